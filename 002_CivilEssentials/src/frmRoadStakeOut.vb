''' <summary>
''' Stakes out road points along a Civil 3D alignment: the user picks drawing locations (or existing
''' COGO points), and each gets an elevation from a chosen profile or surface, a description built
''' from station, offset side and elevation, and a name from a prefix plus its number. On load the
''' form fills the site list, and selection-change handlers cascade from it into the alignment list
''' and then the profile or surface list. Defaults come from the "Road Stake Out" section of
''' menusettings.ini, and Save writes them back. The pick button hides the dialog and loops at the
''' command line until a pick is cancelled, carrying the point number and description defaults
''' forward between rounds.
''' </summary>
Public Class frmRoadStakeOut
    ''' <summary>
    ''' Document whose sites, alignments, surfaces, styles and point settings the form reads; it is
    ''' set in Load, so every other handler depends on Load having run first.
    ''' </summary>
    Public Doc As Autodesk.AECC.Interop.UiLand.AeccDocument
    ''' <summary>
    ''' Point collection of Doc, assigned at the start of each pick session; PtNumExists searches
    ''' it, so it must be set before that check.
    ''' </summary>
    Private aeccpts As Autodesk.AECC.Interop.Land.AeccPoints

    Private Sub frmRoadStakeOut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Doc must be set before both loaders, because each one reads from it.
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Call LoadSites()
        Call LoadSettings()
    End Sub

    Private Sub LoadSites()
        lstSites.Items.Clear()
        Dim aeccsites As Autodesk.AECC.Interop.Land.AeccSites
        Dim aeccsite As Autodesk.AECC.Interop.Land.AeccSite

        aeccsites = Doc.Sites
        ' "<Siteless>" is a marker entry at index 0; Load_SiteAlignments, Load_Profiles and the
        ' pick loop test for this exact text to use the document's siteless alignments instead of
        ' a named site.
        lstSites.Items.Add("<Siteless>")
        For Each aeccsite In aeccsites
            lstSites.Items.Add(aeccsite.Name)
        Next
        ' Setting index 0 raises lstSites_SelectedIndexChanged, which fills the alignment list
        ' and, through that list's own selection change, the profile or surface list.
        lstSites.SelectedIndex = 0
        ' Checking the profile option raises its CheckedChanged handler when the value changes,
        ' which loads profiles for the selected alignment and sets the label.
        optRoadElev_Profile.Checked = True
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        ' Hiding rather than closing keeps the form instance, so its fields and control values
        ' remain for the next time it is shown.
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim curdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            ' FindFile searches the host's support paths relative to the current drawing; any
            ' exception here or in ShowHelp is caught and ignored, so Help then does nothing.
            Dim secondaryPath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, secondaryPath, "set-lot-stakeout.htm")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads one entry from an INI file; when the reader returns nothing for the entry, the
    ''' supplied default is returned, so a missing key yields the built-in default.
    ''' </summary>
    Private Function ReadSetting(ByVal section As String, ByVal entry As String, ByVal filename As String, ByVal defaultval As String) As String
        Dim SettingFileReader As New Org.Mentalis.Files.IniReader(filename)
        Dim temp As Object = SettingFileReader.ReadString(section, entry)
        If temp = Nothing Then
            Return defaultval
        Else
            Return temp
        End If
    End Function

    Private Sub LoadSettings()
        Dim MenuSettingsFile As String
        Dim curdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            ' If the file cannot be located the exception is caught and loading continues, so the
            ' form still opens.
            MenuSettingsFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("menusettings.ini", curdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Exception
            MenuSettingsFile = ""
        End Try
        ' The starting point number comes from the document's next-point-number setting, not from
        ' the INI file, and cmdSave never stores it.
        txtPointNumber.Text = Doc.Settings.PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.ToString
        txtDescriptionPrefix.Text = ReadSetting("Road Stake Out", "Description Prefix", MenuSettingsFile, "F")
        txtDescriptionSuffix.Text = ReadSetting("Road Stake Out", "Description Suffix", MenuSettingsFile, "LOT/LOT")
        txtNamePrefix.Text = ReadSetting("Road Stake Out", "Name Prefix", MenuSettingsFile, "LOTPTS_")
        txtElevationAdjustment.Text = ReadSetting("Road Stake Out", "Elevation Adjustment", MenuSettingsFile, "-1.00")
        Dim stadesc As String = ReadSetting("Road Stake Out", "Add Station Desc", MenuSettingsFile, "0")
        Dim offdesc As String = ReadSetting("Road Stake Out", "Add Offset Desc", MenuSettingsFile, "0")
        ' Only the exact text "0" unchecks a box; any other stored value, such as the "1" written
        ' by cmdSave, checks it.
        If stadesc = "0" Then chkAddStationDesc.Checked = False Else chkAddStationDesc.Checked = True
        If offdesc = "0" Then chkAddOffset.Checked = False Else chkAddOffset.Checked = True


        Dim pointstyle As String = ReadSetting("Road Stake Out", "Point Style", MenuSettingsFile, "")
        Dim labelstyle As String = ReadSetting("Road Stake Out", "Label Style", MenuSettingsFile, "")
        Dim follow As Boolean
        ' Every style name is added; a saved name that matches one becomes the selection, and
        ' follow records that a match was found.
        For Each opstyle As Autodesk.AECC.Interop.Land.AeccPointStyle In Doc.PointStyles
            cboPointStyle.Items.Add(opstyle.Name)
            If pointstyle = opstyle.Name Then
                cboPointStyle.Text = pointstyle
                follow = True
            End If
        Next
        ' With no saved match the first style is selected, and with no styles at all the combo
        ' stays empty.
        If Not follow Then
            If Doc.PointStyles.Count > 0 Then cboPointStyle.SelectedIndex = 0
        End If

        Dim follow2 As Boolean
        ' Same matching as for point styles, applied to the document's point label styles.
        For Each oplabelstyle As Autodesk.AECC.Interop.Land.AeccLabelStyle In Doc.PointLabelStyles
            cboPointLabelStyle.Items.Add(oplabelstyle.Name)
            If labelstyle = oplabelstyle.Name Then
                cboPointLabelStyle.Text = labelstyle
                follow2 = True
            End If
        Next
        If Not follow2 Then
            If Doc.PointLabelStyles.Count > 0 Then cboPointLabelStyle.SelectedIndex = 0
        End If
    End Sub

    Private Sub optRoadElev_Profile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRoadElev_Profile.CheckedChanged
        ' CheckedChanged fires for the option being unchecked as well as the one being checked, so
        ' the reload runs only in the checked case to avoid loading twice.
        If optRoadElev_Profile.Checked Then
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
            lblAECCObject.Text = "Profile:"
        End If
        ' Runs on every change of either option; there is no handler for the None option itself,
        ' so choosing None is picked up here when the previously checked option fires on being
        ' unchecked.
        Call EnableDisableFields()
    End Sub

    Private Sub optRoadElev_Surface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRoadElev_Surface.CheckedChanged
        If optRoadElev_Surface.Checked Then
            Load_Surfaces(lstAECCObject)
            lblAECCObject.Text = "Surface:"
        End If
        Call EnableDisableFields()
    End Sub

    Private Sub EnableDisableFields()
        lstAECCObject.Enabled = Not optRoadElev_None.Checked
        lblAECCObject.Enabled = Not optRoadElev_None.Checked
    End Sub

    Private Sub lstSites_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSites.SelectedIndexChanged
        ' Both dependent lists are cleared first so that, if the new site has no alignments, no
        ' profile or surface from the previous site stays selectable.
        lstAligns.Items.Clear()
        lstAECCObject.Items.Clear()
        ' Load_SiteAlignments selects the first alignment when there is one, which raises
        ' lstAligns_SelectedIndexChanged and refills the profile or surface list.
        Call Load_SiteAlignments(lstSites.Text, lstAligns)
    End Sub

    Private Sub lstAligns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAligns.SelectedIndexChanged
        ' Surfaces do not depend on the alignment but are reloaded here anyway; with None selected
        ' the list is just emptied.
        If optRoadElev_Profile.Checked Then
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
        ElseIf optRoadElev_Surface.Checked Then
            Load_Surfaces(lstAECCObject)
        Else
            lstAECCObject.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills a combo with the alignment names of the named site, or of the document's siteless
    ''' alignments for the "&lt;Siteless&gt;" entry, and selects the first one when any exist; a
    ''' site name that Item cannot find throws to the caller.
    ''' </summary>
    Sub Load_SiteAlignments(ByVal sitename As String, ByVal lst As System.Windows.Forms.ComboBox)
        lst.Items.Clear()
        Dim aeccsites As Autodesk.AECC.Interop.Land.AeccSites
        Dim aeccsite As Autodesk.AECC.Interop.Land.AeccSite
        Dim aeccalignments As Autodesk.AECC.Interop.Land.AeccAlignments
        Dim aeccalignmentsless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless
        Dim alignment As Autodesk.AECC.Interop.Land.AeccAlignment

        If sitename = "<Siteless>" Then
            aeccalignmentsless = Doc.AlignmentsSiteless
            For Each alignment In aeccalignmentsless
                lst.Items.Add(alignment.Name)
            Next
            If aeccalignmentsless.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        Else
            aeccsites = Doc.Sites
            aeccsite = aeccsites.Item(sitename)
            aeccalignments = aeccsite.Alignments
            For Each alignment In aeccalignments
                lst.Items.Add(alignment.Name)
            Next
            If aeccalignments.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a combo with the profiles of one alignment, looked up by site and alignment name; with
    ''' excludesurf set, existing-ground profiles are left out. An empty alignment collection exits
    ''' with the list cleared, and any exception, such as an unknown name, is swallowed, leaving the
    ''' list as far as it got.
    ''' </summary>
    Sub Load_Profiles(ByVal sitename As String, ByVal alignname As String, ByVal lst As System.Windows.Forms.ComboBox, ByVal excludesurf As Boolean)
        lst.Items.Clear()
        Dim aeccsites As Autodesk.AECC.Interop.Land.AeccSites
        Dim aeccsite As Autodesk.AECC.Interop.Land.AeccSite
        Dim aeccalignments As Autodesk.AECC.Interop.Land.AeccAlignments
        Dim aeccalignmentsless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless
        Dim aeccalignment As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim aeccprofiles As Autodesk.AECC.Interop.Land.AeccProfiles
        Dim aeccprofile As Autodesk.AECC.Interop.Land.AeccProfile

        Try
            If sitename = "<Siteless>" Then
                aeccalignmentsless = Doc.AlignmentsSiteless
                If aeccalignmentsless.Count > 0 Then
                    aeccalignment = aeccalignmentsless.Item(alignname)
                Else
                    Exit Sub
                End If
            Else
                aeccsites = Doc.Sites
                aeccsite = aeccsites.Item(sitename)
                aeccalignments = aeccsite.Alignments
                If aeccalignments.Count > 0 Then
                    aeccalignment = aeccalignments.Item(alignname)
                Else
                    Exit Sub
                End If
            End If
            aeccprofiles = aeccalignment.Profiles
            For Each aeccprofile In aeccprofiles
                If excludesurf Then
                    If Not aeccprofile.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccExistingGround Then
                        lst.Items.Add(aeccprofile.Name)
                    End If
                Else
                    lst.Items.Add(aeccprofile.Name)
                End If
            Next
            If aeccprofiles.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lists every surface in the document, independent of site and alignment, and selects the
    ''' first one.
    ''' </summary>
    Sub Load_Surfaces(ByVal lst As System.Windows.Forms.ComboBox)
        lst.Items.Clear()
        Dim aeccsurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim aeccsurface As Autodesk.AECC.Interop.Land.AeccSurface
        aeccsurfaces = Doc.Surfaces
        For Each aeccsurface In aeccsurfaces
            lst.Items.Add(aeccsurface.Name)
        Next
        If aeccsurfaces.Count > 0 Then
            lst.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Checks the point number and elevation adjustment, hides the dialog, then repeats pick,
    ''' compute, describe, and create or edit until a pick is cancelled. Each round reads the
    ''' alignment and elevation source afresh from the dialog controls by name.
    ''' </summary>
    Private Sub cmdPickLotPts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickLotPts.Click
        Dim pt1(2), elev, origelev, i, l, n, o As Double
        Dim ptnum As Long
        Dim desc, descpre, descsuf, ptdescpre, ptdescsuf, pttext, nexttest, nameprefix As String
        Dim ptdescsta, ptdescoff As Boolean
        Dim adjustment As Double
        Dim aeccpt1, aeccpt2 As Autodesk.AECC.Interop.Land.AeccPoint
        aeccpts = Doc.Points
        ' The text is converted implicitly, so a point number that is not numeric throws here.
        ptnum = txtPointNumber.Text
        If chkEditRoadPoint.Checked = False Then
            ' In edit mode the number is not checked, because existing points keep their own
            ' numbers.
            If PtNumExists(ptnum) = True Then
                MsgBox("Point Number Already Exists!", MsgBoxStyle.Critical, "Error")
                Exit Sub
            End If
        End If
        ' A non-numeric adjustment throws here, before the dialog is hidden.
        adjustment = txtElevationAdjustment.Text
        Me.Hide()
        descpre = txtDescriptionPrefix.Text
        descsuf = txtDescriptionSuffix.Text
        ptdescsta = chkAddStationDesc.Checked
        ptdescoff = chkAddOffset.Checked
        nameprefix = txtNamePrefix.Text
        ' ptdescpre and ptdescsuf hold the defaults offered at the command-line prompts; they
        ' start from the dialog values and afterwards take whatever was entered in the previous
        ' round.
        ptdescpre = descpre
        ptdescsuf = descsuf
        ' pttext is the default answer to the "Show Dialogue Box" prompt; it starts at "Y" and
        ' then follows the last answer.
        pttext = "Y"
        nexttest = "Y"
        Dim MdiActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = MdiActiveDocument.Editor
        Dim donepicking As Boolean
        donepicking = False
        While donepicking = False

            Dim lineradialdir, stationng As String
            Dim aeccsurface As Autodesk.AECC.Interop.Land.AeccSurface
            Dim aeccsurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
            Dim aeccprofiles As Autodesk.AECC.Interop.Land.AeccProfiles
            Dim aeccprofile As Autodesk.AECC.Interop.Land.AeccProfile
            Dim aeccalignments As Autodesk.AECC.Interop.Land.AeccAlignments
            Dim aeccalignmentsless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless
            Dim aeccalignment As Autodesk.AECC.Interop.Land.AeccAlignment
            Dim aeccpoint As Autodesk.AECC.Interop.Land.AeccPoint
            Dim acadtext1 As Autodesk.AutoCAD.Interop.Common.AcadText
            Dim acadtext2 As Autodesk.AutoCAD.Interop.Common.AcadText
            Dim acadlinevar As Object
            If lstSites.Text = "<Siteless>" Then
                aeccalignmentsless = Doc.AlignmentsSiteless
                aeccalignment = aeccalignmentsless.Item(lstAligns.Text)
            Else
                aeccalignments = Doc.Sites.Item(lstSites.Text).Alignments
                aeccalignment = aeccalignments.Item(lstAligns.Text)
            End If

            If chkEditRoadPoint.Checked Then
                ' Cancelling, or picking anything that is not a COGO point, returns Nothing and
                ' ends the whole command.
                aeccpt1 = PickCogo(vbCrLf & "Pick the existing Lot Stakeout Point -> ")
                If aeccpt1 Is Nothing Then
                    donepicking = True
                    Exit Sub
                End If
                pt1(0) = aeccpt1.Easting
                pt1(1) = aeccpt1.Northing
                pt1(2) = 0
            Else
                Dim PointPrompt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "Pick a Road Stakeout Location Point -> ")
                ' AllowNone lets Enter end the session: any status other than OK, including None
                ' for an empty reply, exits.
                PointPrompt.AllowNone = True
                Dim PointResult As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(PointPrompt)
                If Not PointResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    donepicking = True
                    Exit Sub
                End If
                Dim PickedPoint As Autodesk.AutoCAD.Geometry.Point3d = PointResult.Value
                pt1(0) = PickedPoint.X
                pt1(1) = PickedPoint.Y
                ' The picked Z is discarded; the point's elevation is set separately below.
                pt1(2) = 0
            End If

            ' StationOffset writes the station into n and the signed offset into o for the picked
            ' XY.
            aeccalignment.StationOffset(pt1(0), pt1(1), n, o)
            ' PointLocation at offset 0 gives the XY on the alignment at the same station, so the
            ' point moves onto the centreline while n stays unchanged.
            If chkForceCL.Checked Then
                aeccalignment.PointLocation(n, 0, l, i)
                pt1(0) = l
                pt1(1) = i
                pt1(2) = 0
            End If
            ' Elevation is the source elevation minus the adjustment, so with the default
            ' adjustment of -1.00 a profile elevation of 105.50 at station n gives 106.50.
            If optRoadElev_Profile.Checked Then
                ' "None" or an empty selection means no elevation source, which gives 0.
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    aeccprofiles = aeccalignment.Profiles
                    aeccprofile = aeccprofiles.Item(lstAECCObject.Text)
                    origelev = aeccprofile.ElevationAt(n)
                    elev = origelev - adjustment
                Else
                    elev = 0
                End If
            ElseIf optRoadElev_Surface.Checked Then
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    aeccsurfaces = Doc.Surfaces
                    aeccsurface = aeccsurfaces.Item(lstAECCObject.Text)
                    ' The surface is sampled at pt1, which is the centreline point when Force CL
                    ' is checked.
                    origelev = aeccsurface.FindElevationAtXY(pt1(0), pt1(1))
                    ' When the surface returns exactly -99999.99, the elevation is 0, as with no
                    ' object.
                    If Not origelev = -99999.99 Then
                        elev = origelev - adjustment
                    Else
                        elev = 0
                    End If
                Else
                    elev = 0
                End If
            Else
                elev = 0
            End If
            ' An offset of exactly 0 counts as left.
            If o <= 0 Then
                lineradialdir = "L"
            Else
                lineradialdir = "R"
            End If
            ' Cases are tested from the highest down on the station rounded to two places, so a
            ' station of 10, 100 or 1000 takes the upper range. Worked values: 45.2 gives
            ' "0+045.20", 345.2 gives "0+345.20", 1234.56 gives "1+234.56", 1005 gives "1+005.00".
            ' Negative stations and those above 10000 fall to Case Else and keep the plain number
            ' text.
            Dim rndn As Double = Math.Round(n, 2, MidpointRounding.AwayFromZero)
            Select Case rndn
                Case 1000 To 10000
                    stationng = Mid(rndn, 1, 1) & "+" & Format((rndn - Mid(rndn, 1, 1) * 1000), "000.00")
                Case 100 To 1000
                    stationng = "0+" & Format(n, "0.00")
                Case 10 To 100
                    stationng = "0+0" & Format(n, "0.00")
                Case 0 To 10
                    stationng = "0+00" & Format(n, "0.00")
                Case Else
                    stationng = n
            End Select

            ' MyGetString upper-cases replies and returns an empty string on Enter or cancel, so
            ' either one keeps the previous default.
            descpre = MyGetString(vbCrLf & "Description Prefix <Hit ENTER to Accept <" & ptdescpre & "> : ")
            If descpre = "" Then descpre = ptdescpre
            descsuf = MyGetString(vbCrLf & "Description Suffix <Hit ENTER to Accept <" & ptdescsuf & "> : ")
            If descsuf = "" Then descsuf = ptdescsuf
            ' Prefix "F" with the offset and station flags on, a left point at station 345.2,
            ' elevation 106.5 and suffix "LOT/LOT" give "F_L_0+345.20_106.500_LOT/LOT"; elevations
            ' of zero or below are left out.
            desc = ""
            If Not descpre = "" Then desc = descpre
            If ptdescoff Then desc = desc & "_" & lineradialdir
            If ptdescsta Then desc = desc & "_" & stationng
            If elev > 0 Then desc = desc & "_" & Format(elev, "0.000")
            If Not descsuf = "" Then desc = desc & "_" & descsuf
            Dim finaldesc As String = desc
            ' A description that ends up empty is stored as a single period.
            If finaldesc = "" Then finaldesc = "."

            If chkEditRoadPoint.Checked Then
                aeccpt1.Elevation = elev
                ' The name is the prefix, an underscore and the number, so the default prefix
                ' "LOTPTS_" with point 12 gives "LOTPTS__12".
                aeccpt1.Name = nameprefix & "_" & aeccpt1.Number
                aeccpt1.RawDescription = finaldesc
                aeccpt1.Update()
                aeccpt1.LabelStyle = cboPointLabelStyle.Text
                aeccpt1.Style = cboPointStyle.Text
            Else
                ' Checked again every round because numbers advance by one per point and can run
                ' into points already in the drawing; on a clash the document's next point number
                ' is used instead.
                If PtNumExists(ptnum) = True Then
                    MsgBox("This Point Number Exists, replacing with next Available Point Number in Database", MsgBoxStyle.Critical, "Error")
                    ptnum = Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value
                End If
                ' ptnum is written to the next-point-number setting immediately before Add, and
                ' the name below is built from the same ptnum.
                Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value = ptnum
                aeccpt2 = aeccpts.Add(pt1)
                aeccpt2.Elevation = elev
                aeccpt2.Name = nameprefix & "_" & ptnum
                aeccpt2.RawDescription = finaldesc
                aeccpt2.Update()
                aeccpt2.LabelStyle = cboPointLabelStyle.Text
                aeccpt2.Style = cboPointStyle.Text
            End If
            nexttest = MyGetString(vbCrLf & "Show Dialogue Box Entry Screen <" & pttext & "> : ")
            If nexttest = "" Then nexttest = pttext
            ' Any reply other than Y (case ignored) skips the edit dialog; the reply becomes the
            ' default for the next round.
            If UCase(nexttest) = "Y" Then
                Dim frmLotStakeoutPtEdit As New frmLotStakeoutPtEdit
                If chkEditRoadPoint.Checked Then
                    frmLotStakeoutPtEdit.point = aeccpt1
                Else
                    frmLotStakeoutPtEdit.point = aeccpt2
                End If
                frmLotStakeoutPtEdit.ShowDialog()
                frmLotStakeoutPtEdit.Dispose()
            End If
            ' Advanced even in edit mode, where ptnum is not used for the point, so the dialog
            ' shows the following number when it is shown again.
            txtPointNumber.Text = ptnum + 1
            txtDescriptionPrefix.Text = descpre
            txtDescriptionSuffix.Text = descsuf
            ptnum = ptnum + 1
            ptdescpre = txtDescriptionPrefix.Text
            ptdescsuf = txtDescriptionSuffix.Text
            pttext = UCase(nexttest)
        End While
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Looks up a point number in aeccpts; a Find result of Nothing, or any exception, counts as
    ''' not existing.
    ''' </summary>
    Private Function PtNumExists(ByVal PtNum As Integer) As Boolean
        Try
            If aeccpts.Find(PtNum) Is Nothing Then
                PtNumExists = False
            Else
                PtNumExists = True
            End If
        Catch ex As Exception
            PtNumExists = False
        End Try
    End Function
    ''' <summary>
    ''' Prompts for one entity and converts its ObjectId to the COM object through its OldId;
    ''' returns it only when it is a COGO point, and otherwise Nothing, including on cancel.
    ''' </summary>
    Private Function PickCogo(ByVal prompt As String) As Autodesk.AECC.Interop.Land.AeccPoint
        Dim MdiActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = MdiActiveDocument.Editor
        Dim promptOptions As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & prompt)
        Dim result As Autodesk.AutoCAD.EditorInput.PromptEntityResult = ed.GetEntity(promptOptions)
        Dim aeccobject As Object
        If Not (result.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            PickCogo = Nothing
            Exit Function
        End If
        Dim selectedId As Autodesk.AutoCAD.DatabaseServices.ObjectId = result.ObjectId
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction
            Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = tm.GetObject(selectedId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)
            aeccobject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(selectedId.OldId)
            If TypeOf aeccobject Is Autodesk.AECC.Interop.Land.AeccPoint Then
                PickCogo = aeccobject
                Exit Function
            Else
                PickCogo = Nothing
                Exit Function
            End If
        End Using
    End Function
    ''' <summary>
    ''' Prompts for a string at the command line and returns it upper-cased; Escape or any other
    ''' non-OK status returns an empty string, which callers treat the same as Enter.
    ''' </summary>
    Private Function MyGetString(ByVal prompt As String) As String
        Dim MdiActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = MdiActiveDocument.Editor
        Dim result As Autodesk.AutoCAD.EditorInput.PromptResult = ed.GetString(vbCrLf & prompt)
        If Not (result.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            MyGetString = ""
            Exit Function
        End If
        Dim tempstr As String = result.StringResult
        MyGetString = UCase(tempstr)
    End Function
    ''' <summary>
    ''' Writes the current dialog values back to the same INI section and keys that LoadSettings
    ''' reads; if menusettings.ini cannot be found, a message is shown and nothing is written.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim MenuSettingsFile As String
        Dim curdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            MenuSettingsFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("menusettings.ini", curdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Exception
            MenuSettingsFile = ""
            MsgBox("Settings file menusettings.ini could not be found. Settings were not saved.", vbCritical, "Error")
            Exit Sub
        End Try
        Dim menureader As New Org.Mentalis.Files.IniReader(MenuSettingsFile)
        menureader.Write("Road Stake Out", "Description Prefix", txtDescriptionPrefix.Text)
        menureader.Write("Road Stake Out", "Description Suffix", txtDescriptionSuffix.Text)
        menureader.Write("Road Stake Out", "Name Prefix", txtNamePrefix.Text)
        ' Saved as typed; cmdPickLotPts converts it to a number only when picking starts.
        menureader.Write("Road Stake Out", "Elevation Adjustment", txtElevationAdjustment.Text)
        menureader.Write("Road Stake Out", "Point Style", cboPointStyle.Text)
        menureader.Write("Road Stake Out", "Label Style", cboPointLabelStyle.Text)
        Dim stadesc As String
        Dim offdesc As String
        ' Flags are stored as "0" or "1", matching the test in LoadSettings that treats only "0"
        ' as off.
        If chkAddStationDesc.Checked = False Then stadesc = "0" Else stadesc = "1"
        If chkAddOffset.Checked = False Then offdesc = "0" Else offdesc = "1"
        menureader.Write("Road Stake Out", "Add Station Desc", stadesc)
        menureader.Write("Road Stake Out", "Add Offset Desc", offdesc)
    End Sub
End Class
