' Handles the surface form's template-file buttons and builds a new surface when OK is pressed.
' Template files (.srf) are loaded into lstParcel through ReadDefaultPF and saved from it through
' WriteDefaultPF, and ParcelSurfFileName remembers the last path chosen. OK samples points from
' the selected TIN surface into a flat x,y,z array and raises each point by the depth of the first
' listed parcel that contains it, or else by the optional overall parcel's depth. It then writes
' the points to a text file or to Civil 3D points, builds a new TIN from them, and adds
' inward-offset parcel boundaries as breaklines before updating the surface. OK sets maxlngcnt,
' which also scales WritePointsToFile's progress bar.
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click
        Dim MyFileName As String
        Dim FileLoc As OpenFileDialog
        FileLoc = New OpenFileDialog()
        Dim MyDir = gDocument.Path.ToString & "\"
        ' From here on, a runtime error does not stop the handler; the only error checked is the
        ' one from ReadDefaultPF, which Err.Clear isolates.
        On Error Resume Next
        FileLoc.InitialDirectory = MyDir
        FileLoc.Filter = "Surface Templates (*.srf)|*.srf|All Files (*.*)|*.*"
        FileLoc.InitialDirectory = gDocument.Path
        If FileLoc.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MyFileName = FileLoc.FileName
            FileLoc.Dispose()
            FileLoc = Nothing
            If Not (MyFileName Is Nothing) Then
                Err.Clear()
                ' ReadDefaultPF fills lstParcel from the chosen template, and ParcelSurfFileName
                ' is updated only if that load raised no error.
                ReadDefaultPF(MyFileName, lstParcel)
                If Err.Number = 0 Then
                    ParcelSurfFileName = MyFileName
                Else
                    MsgBox(Err.Description)
                End If
            End If
            ' This runs whenever the dialog returned OK, even if the load failed, so the button
            ' states always match the current list contents.
            Enable_Del_Change()
        End If
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub
    ''' <summary>
    ''' Saving also makes the chosen file the current template, so a later OK build writes its
    ''' settings back to this same path.
    ''' </summary>
    Private Sub cmdSaveAs_Click(sender As Object, e As EventArgs) Handles cmdSaveAs.Click
        Dim MyFileName As String
        Dim FileLoc As SaveFileDialog
        FileLoc = New SaveFileDialog()
        Dim MyDir = gDocument.Path.ToString & "\"
        FileLoc.InitialDirectory = MyDir
        FileLoc.Filter = "Surface Templates (*.srf)|*.srf|All Files (*.*)|*.*"
        If FileLoc.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MyFileName = FileLoc.FileName
            ParcelSurfFileName = MyFileName
            WriteDefaultPF(ParcelSurfFileName, lstParcel)
        End If
        FileLoc = Nothing
    End Sub
    Private Sub cmdSort_Click(sender As Object, e As EventArgs) Handles cmdSort.Click
        SortListBox(lstParcel)
    End Sub
    ''' <summary>
    ''' Builds the output surface in a fixed order: validate the inputs, gather the points, add
    ''' parcel depths, write the points, create the TIN, add breaklines, then update. Every early
    ''' exit goes through skipend, which hides the progress controls.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ActiveDocument
        If txtOutputSurf.Text <> "" Then
            If lstParcel.Items.Count > 0 Then
                If chkProcessOverallParcel.Checked Then
                    ' The overall parcel must come from a site other than the listed parcels'.
                    If cboOverallSite.Text = cboSite.Text Then GoTo OverallSiteSame
                End If
                Dim Overallpi As ParcelInfo
                Dim SurfOutName As String = txtOutputSurf.Text
                Dim SurfOut As Autodesk.AECC.Interop.Land.AeccSurface
                Dim resp As Boolean
                Try
                    ' If the lookup throws, the output name is treated as new and resp stays
                    ' False. resp is True only when the user agrees to overwrite, and later
                    ' triggers removal of the old surface and of its first breakline.
                    If Not Sfs.Item(SurfOutName) Is Nothing Then
                        If MsgBoxResult.Yes = MsgBox("This surface " & txtOutputSurf.Text & " already exists, do you want to overwrite it?", MsgBoxStyle.YesNo) Then
                            resp = True
                        Else
                            GoTo skipend
                        End If
                    End If
                Catch ex As Exception
                    resp = False
                End Try
                If cboSurf.Items(cboSurf.SelectedIndex).ToString = SurfOutName Then
                    MsgBox("Input and Output Surfaces must be different")
                    GoTo skipend
                End If
                ' Despite its name, SurfOut holds the selected input surface here; only TIN
                ' surfaces can be sampled below.
                SurfOut = Sfs.Item(cboSurf.Items(cboSurf.SelectedIndex))

                If SurfOut.Type <> Autodesk.AECC.Interop.Land.AeccSurfaceType.aecckTinSurface Then
                    MsgBox("Only TinSurfaces allowed")
                    GoTo skipend
                End If
                Dim SurfTin As Autodesk.AECC.Interop.Land.AeccTinSurface
                SurfTin = SurfOut
                ' Overallpi is filled only when this box is checked, and every later use of it is
                ' guarded by the same check.
                If chkProcessOverallParcel.Checked Then
                    Overallpi = New ParcelInfo
                    Dim tpc As Autodesk.AECC.Interop.Land.AeccParcel
                    tpc = gDocument.Sites(cboOverallSite.Text).Parcels(cboOverallParcel.Text)
                    Overallpi.plpt = Parcel2PL(tpc)
                    Overallpi.Depth = txtOverallDepth.Text
                    Overallpi.Number = tpc.ObjectID
                    Overallpi.Name = tpc.Name
                End If

                gSite = gDocument.Sites(cboSite.Text)
                Pcs = gSite.Parcels
                Dim PlinePt() As Double
                Dim GridPt() As Double
                Dim ExistingPt() As Double
                ' When chkUseExistingSurfaceTriangle is checked, the object and grid sampling
                ' options are ignored and the existing TIN's own points are used instead.
                If chkSampleObjects.Checked And (chkUseExistingSurfaceTriangle.Checked = False) Then
                    PlinePt = GetListofPointsonSurface(SurfTin)
                End If
                If chkSampleGrid.Checked And (chkUseExistingSurfaceTriangle.Checked = False) Then
                    GridPt = GetListofPointsonSurface2(SurfTin, CInt(txtGridFactor.Text))
                End If
                If chkUseExistingSurfaceTriangle.Checked Then
                    ExistingPt = GetListOfExistingPoints(SurfTin)
                End If
                If chkSampleGrid.Checked And chkSampleObjects.Checked And (chkUseExistingSurfaceTriangle.Checked = False) Then
                    ' The point arrays are flat, with three doubles per point, so the upper bounds
                    ' tested against 100000 count coordinates. The user can cancel before any long
                    ' build starts.
                    If (UBound(PlinePt) + UBound(GridPt)) > 100000 Then
                        If (MsgBox("There will be approx " & (UBound(PlinePt) + UBound(GridPt)) & "  points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = vbNo) Then
                            GoTo skipend
                        End If
                    End If
                    ExistingPt = CombineList(PlinePt, GridPt)
                ElseIf chkSampleObjects.Checked And (chkSampleGrid.Checked = False) And (chkUseExistingSurfaceTriangle.Checked = False) Then
                    If UBound(PlinePt) > 100000 Then
                        If (MsgBox("There will be approx " & UBound(PlinePt) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = vbNo) Then
                            GoTo skipend
                        End If
                    End If
                    ExistingPt = PlinePt
                ElseIf chkSampleGrid.Checked And (chkSampleObjects.Checked = False) And (chkUseExistingSurfaceTriangle.Checked = False) Then
                    If UBound(GridPt) > 100000 Then
                        If (MsgBox("There will be approx " & UBound(GridPt) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = vbNo) Then
                            GoTo skipend
                        End If
                    End If
                    ExistingPt = GridPt
                ElseIf chkUseExistingSurfaceTriangle.Checked = True Then
                    If UBound(ExistingPt) > 100000 Then
                        If (MsgBox("There will be approx " & UBound(ExistingPt) & " points on the new surface. This is gonna take a long time. Are you sure you want to go ahead with this?", vbYesNo, "Confirm") = vbNo) Then
                            GoTo skipend
                        End If
                    End If
                End If
                objcls.Visible = True
                objclsLabel.Visible = True
                objclsLabel.Text = "Adjusting Surface Points..."
                Application.DoEvents()
                Dim lngcnt As Long
                Dim pc As ParcelInfo
                Dim ParcelCount As Long
                ' A Nothing array means no sampling option produced points; maxlngcnt below needs
                ' a real array.
                If ExistingPt Is Nothing Then GoTo SufaceNotBuildAsNoPoints
                ' maxlngcnt is kept outside this method so that WritePointsToFile can scale the
                ' same progress bar.
                maxlngcnt = UBound(ExistingPt)
                objcls.Maximum = Math.Max(maxlngcnt, 0)
                objcls.Minimum = 0
                objcls.Value = 0
                Dim pcinfos As Collection = GetAllParcelInfos(lstParcel, ParcelCount)
                ' The current parcel list is saved to the active template before building, so the
                ' settings used for this surface persist.
                WriteDefaultPF(ParcelSurfFileName, lstParcel)
                ' An empty or single-element array is treated as holding no points.
                If UBound(ExistingPt) <= 0 Then GoTo SufaceNotBuildAsNoPoints
                Dim tpt(2) As Double
                lngcnt = 0
                ' Steps three doubles at a time. Only x and y go into tpt, whose z stays 0, so
                ' containment is tested in plan. Example: ExistingPt = {5,5,100} inside a parcel
                ' of depth -2 becomes {5,5,98}.
                Do While lngcnt <= UBound(ExistingPt)
                    tpt(0) = ExistingPt(lngcnt)
                    tpt(1) = ExistingPt(lngcnt + 1)
                    Dim found As Boolean = False
                    ' Only the first parcel in collection order that contains the point applies
                    ' its depth, so overlapping parcels never stack depths.
                    For Each pc In pcinfos
                        If IsPtinPL(tpt, pc.plpt) Then
                            Dim Depth As Double = pc.Depth
                            ExistingPt(lngcnt + 2) = ExistingPt(lngcnt + 2) + Depth
                            found = True
                            Exit For
                        End If
                    Next
                    ' The overall parcel acts as a fallback, used only for points outside every
                    ' listed parcel.
                    If chkProcessOverallParcel.Checked And found = False Then
                        If IsPtinPL(tpt, Overallpi.plpt) Then
                            Dim Depth As Double = Overallpi.Depth
                            ExistingPt(lngcnt + 2) = ExistingPt(lngcnt + 2) + Depth
                        End If
                    End If
                    lngcnt = lngcnt + 3
                    SetProgressValue(objcls, maxlngcnt, lngcnt)

                Loop
                objcls.Visible = False
                objclsLabel.Visible = False
                Application.DoEvents()

                Dim FileName As String
                If rbCreatePointFile.Checked Then
                    ' The file sits in the drawing's folder and is named after the output surface;
                    ' for example, output name FG gives FG.txt there.
                    FileName = gDocument.Path.ToString & "\" & txtOutputSurf.Text & ".txt"
                    Try
                        WritePointsToFile(ExistingPt, FileName)
                    Catch ex As Exception
                        ' WritePointsToFile has already shown the error before rethrowing, so the
                        ' build just stops.
                        GoTo skipend
                    End Try
                End If
                If rbCreateAeccPoints.Checked Then
                    ' The output name is passed twice; the point group found below is looked up by
                    ' this same name.
                    CreateTinPointsFromArray(ExistingPt, SurfOutName, SurfOutName)
                End If
                Dim TinData As New Autodesk.AECC.Interop.Land.AeccTinCreationData
                If resp Then
                    Try
                        ' The old surface is removed only after the points are written, so a
                        ' failed write leaves it in place.
                        Sfs.Remove(txtOutputSurf.Text)
                    Catch ex As Exception

                    End Try
                End If
                TinData.Name = SurfOutName
                TinData.Style = cboSurfaceStyle.Items(cboSurfaceStyle.SelectedIndex).ToString
                TinData.Description = SurfOutName
                TinData.Layer = "0"
                TinData.BaseLayer = "0"
                Dim TIN As Autodesk.AECC.Interop.Land.AeccTinSurface
                Try
                    TIN = Sfs.AddTinSurface(TinData)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MsgBox("Create Surface: " & txtOutputSurf.Text & " Error. Reason: " & Err.Description)
                    GoTo skipend
                End Try

                If rbCreateAeccPoints.Checked Then
                    Dim pg As Autodesk.AECC.Interop.Land.AeccPointGroup
                    For Each pg In gDocument.PointGroups
                        If pg.Name = SurfOutName Then Exit For
                    Next
                    TIN.PointGroups.Add(pg)
                End If
                If rbCreatePointFile.Checked Then
                    ' PENZ matches the lines WritePointsToFile writes: a point number, then x, y
                    ' and z, separated by commas.
                    TIN.PointFiles.Add(FileName, "PENZ (comma delimited)", False, False, False)
                    If Err.Number Then
                        MsgBox("Error importing a point file.")
                    End If
                End If

                Dim TinBrl As Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines = TIN.Breaklines

                If (resp = True) Then
                    If (TinBrl.Count > 0) Then
                        ' On overwrite, only the breakline at index 0 is removed, and only if one
                        ' exists.
                        TinBrl.Remove(0)
                    End If
                End If
                objcls.Visible = True
                objclsLabel.Visible = True
                objclsLabel.Text = "Calculating Surface Boundaries..."
                Application.DoEvents()

                Dim MaxDim = pcinfos.Count
                Dim lPt As Long
                lPt = 0
                objcls.Maximum = MaxDim
                objcls.Minimum = 0
                objcls.Value = 0
                For Each pc In pcinfos
                    lPt = lPt + 1
                    SetProgressValue(objcls, MaxDim, lPt)
                    Dim pline As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline
                    ' A temporary 2D polyline is built from the parcel boundary so that it can be
                    ' offset; it and any offset copies are deleted by the end of each pass.
                    pline = acDoc.ModelSpace.AddLightWeightPolyline(pc.plpt)
                    ' The first inward offset of 0.01 keeps the breakline just inside the parcel
                    ' edge. Each resulting polyline becomes a 3D polyline whose points come from
                    ' CreateAdjustedPoints using the parcel depth and the input TIN.
                    Dim newpline() As Object = OffsetInside(pline, 0.01)
                    Dim ii As Integer
                    If Not newpline Is Nothing Then
                        For ii = 0 To UBound(newpline)
                            If ii > 0 Then pline.Delete()
                            pline = newpline(ii)
                            Dim Pts() As Double = CreateAdjustedPoints(pline, pc.Depth, SurfTin)

                            Dim aa As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
                            aa = acDoc.ModelSpace.Add3DPoly(Pts)
                            Dim ae(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
                            ae(0) = aa
                            TinBrl.AddStandardBreakline(ae, pc.Name & " Breakline")
                        Next
                    End If
                    If Not chkUseExistingSurfaceTriangle.Checked Then
                        ' A second offset is taken from the current inner polyline. With a grid
                        ' factor of 10 it moves 10/10 - 0.01 = 0.99 further in, 1.0 from the
                        ' parcel edge in total. This pass is skipped when the existing triangle
                        ' points are used.
                        newpline = OffsetInside(pline, ((CDbl(txtGridFactor.Text) / 10) - 0.01))
                        If Not newpline Is Nothing Then
                            For ii = 0 To UBound(newpline)
                                If ii > 0 Then pline.Delete()
                                pline = newpline(ii)
                                Dim Pts() As Double = CreateAdjustedPoints(pline, pc.Depth, SurfTin)

                                Dim aa As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
                                aa = acDoc.ModelSpace.Add3DPoly(Pts)
                                Dim ae(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
                                ae(0) = aa
                                TinBrl.AddStandardBreakline(ae, pc.Name & " Breakline")
                            Next
                        End If
                    End If
                    pline.Delete()
                Next
                Try
                    ' Breaklines and point sources take effect only on Update, so build errors
                    ' surface here, and the progress controls are hidden before the message.
                    TIN.Update()
                Catch ex As Exception
                    objcls.Visible = False
                    objclsLabel.Visible = False
                    Application.DoEvents()
                    MsgBox("Surface Build Error. Reason:" & Err.Description)
                    GoTo skipend
                End Try
                ' 100% done
                SetProgressValue(objcls, maxlngcnt, maxlngcnt)
                acDoc.Utility.Prompt(TIN.Name & " is created successfully." & vbCrLf)
                objcls.Visible = False
                objclsLabel.Visible = False
                Application.DoEvents()
                TinBrl = Nothing
                pcinfos = Nothing
                SurfTin = Nothing
                TIN = Nothing
                ' Closes the form after a successful build; skipend then hides the progress
                ' controls.
                Close()
                GoTo skipend
            Else
                MsgBox("Please specify some parcel to work with. ")
                lstParcel.Focus()

            End If
        Else
            MsgBox("Output Surface Name Can not be empty, please enter it first. ")
            txtOutputSurf.Focus()
        End If
        GoTo skipend
OverallSiteSame:
        MsgBox("The overall site and the site for the parcels must be different")
        GoTo skipend
SufaceNotBuildAsNoPoints:
        MsgBox("We were unable to find any points to use to create the new surface. Please check you advanced settings")
skipend:
        objcls.Visible = False
        objclsLabel.Visible = False
    End Sub
    ''' <summary>
    ''' Returns the surface elevation at X,Y, using -99999 as a "not found" marker. If the exact
    ''' point fails, it tries offsets in turn: 0.05 along X either way, then 0.05 along Y either
    ''' way, then the four points at 0.5 in X and 0.05 in Y, and it stops at the first value above
    ''' the marker. Lookup exceptions are swallowed, so a point off the surface returns -99999
    ''' rather than raising.
    ''' </summary>
    Private Function FindElevation(mySurf As Autodesk.AECC.Interop.Land.AeccTinSurface, X As Double, Y As Double) As Double
        FindElevation = -99999
        Try
            FindElevation = mySurf.FindElevationAtXY(X, Y)
        Catch ex As Exception
        End Try
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.05, Y)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.05, Y)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X, Y + 0.05)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X, Y - 0.05)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.5, Y + 0.05)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.5, Y + 0.05)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X + 0.5, Y - 0.05)
            Catch ex As Exception
            End Try
        End If
        If FindElevation <= -99999 Then
            Try
                FindElevation = mySurf.FindElevationAtXY(X - 0.5, Y - 0.05)
            Catch ex As Exception
            End Try
        End If
    End Function
    ''' <summary>
    ''' Writes one comma-separated line per x,y,z triple, prefixed with that triple's starting index
    ''' as a point number. Example: {10,20,5,11,21,6} gives " 0,10,20,5" and " 3,11,21,6", where Str
    ''' adds the leading space. FileMode.Create overwrites any existing file.
    ''' </summary>
    Private Sub WritePointsToFile(ByVal PointList() As Double, ByVal FileName As String)

        Dim fs As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamWriter = Nothing
        Try
            fs = New System.IO.FileStream(FileName, IO.FileMode.Create)
            sr = New System.IO.StreamWriter(fs)
            Dim MyLong As Long
            Do While MyLong <= UBound(PointList)
                sr.WriteLine(Str(MyLong) & "," & PointList(MyLong) & "," & PointList(MyLong + 1) & "," & PointList(MyLong + 2))
                MyLong = MyLong + 3
                ' Progress is scaled by maxlngcnt, so this relies on cmdOK_Click having set it for
                ' the same array.
                SetProgressValue(objcls, maxlngcnt, MyLong)
            Loop
            sr.Close()
            sr.Dispose()
            fs.Dispose()
        Catch ex As Exception
            MsgBox(Err.Description)
            ' Rethrows after showing the message so that the caller's Try can abandon the build.
            ' The Finally block still disposes the writer and the stream.
            Throw
        Finally
            If sr IsNot Nothing Then sr.Dispose()
            If fs IsNot Nothing Then fs.Dispose()
        End Try
    End Sub
End Class
