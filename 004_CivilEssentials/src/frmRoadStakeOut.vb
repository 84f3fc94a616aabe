' A Civil 3D form that stakes out road points: the user picks a site, an alignment and an
' elevation source (profile, surface or none), then picks locations in the drawing until
' cancelling. Each pick is turned into a station and offset along the alignment, optionally moved
' onto the centreline, and given an elevation. It is then saved as a new or edited COGO point
' whose description joins a prefix, side, station, elevation and suffix. Load fills the site list,
' whose selection cascades into the alignment and profile/surface lists, then reads defaults from
' menusettings.ini, which the Save button writes back. Option Compare Text makes every string
' comparison in the file case-insensitive.
Option Compare Text
Imports AecLandUi = Autodesk.AECC.Interop.UiLand
Imports AecLand = Autodesk.AECC.Interop.Land
Imports CivilEssentials.Org.Mentalis.Files
Imports ace = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports adt = Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports ade = Autodesk.AutoCAD.DatabaseServices.Entity
Imports add = Autodesk.AutoCAD.DatabaseServices.Database
Imports adh = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices
Imports ado = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports aei = Autodesk.AutoCAD.EditorInput
Public Class frmRoadStakeOut

    ''' <summary>
    ''' The active Civil 3D document, set on Load and used by every list loader and by the pick
    ''' loop, so it must be assigned before LoadSites runs.
    ''' </summary>
    Public Doc As AecLandUi.AeccDocument
    ''' <summary>
    ''' Points collection of Doc, assigned at the start of each pick session; PtNumExists reads it,
    ''' so it must be set before that function is called.
    ''' </summary>
    Private aeccpts As AecLand.AeccPoints
    Private Sub frmRoadStakeOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Doc is assigned first because setting SelectedIndex inside LoadSites raises the site and
        ' alignment change handlers, which read Doc.
        Doc = ceApp.AeccCOMApp.ActiveDocument
        LoadSites()
        LoadSettings()
    End Sub

    Private Sub LoadSites()
        ' After Clear the index is -1, so setting it to 0 below always raises
        ' lstSites_SelectedIndexChanged, which loads the alignments and, through them, the profile
        ' or surface list.
        lstSites.Items.Clear()
        Dim AeccSites As AecLand.AeccSites = Doc.Sites
        Dim AeccSite As AecLand.AeccSite
        ' "<Siteless>" is a marker entry, not a site name; every loader compares the site text
        ' against it to choose Doc.AlignmentsSiteless instead of Doc.Sites.
        lstSites.Items.Add("<Siteless>")
        For Each AeccSite In AeccSites
            lstSites.Items.Add(AeccSite.Name)
        Next
        lstSites.SelectedIndex = 0
        optRoadElev_Profile.Checked = True
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        ' Hides rather than closes, so the form is not disposed and its control values persist.
        Me.Hide()
    End Sub


    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim ThisDrawing As add = ceDatabase.GetCurDwg
        Try
            ' FindFile throws when the help file is not on the support path; the empty Catch means
            ' the button then does nothing.
            Dim HelpFilePath As String = adh.Current.FindFile("Civil3dEssentials.chm", ThisDrawing, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(cmdHelp, HelpFilePath, "set-lot-stakeout.htm")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns defaultval when the INI entry comes back as Nothing, otherwise the stored text;
    ''' every setting in LoadSettings goes through here.
    ''' </summary>
    Private Function ReadSetting(ByVal section As String, ByVal entry As String, ByVal filename As String, ByVal defaultval As String) As String
        Dim IniRdr As IniReader = New IniReader(filename)
        Dim retstr As Object = IniRdr.ReadString(section, entry)
        If retstr = Nothing Then
            Return defaultval
        Else
            Return retstr
        End If
    End Function
    Private Sub LoadSettings()
        Dim SettingsFile As String
        Dim ThisDrawing As add = ceDatabase.GetCurDwg
        Try
            ' A missing menusettings.ini makes FindFile throw; the path is then left empty and
            ' each ReadSetting call passes that empty name to IniReader.
            SettingsFile = adh.Current.FindFile("menusettings.ini", ThisDrawing, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Exception
            SettingsFile = ""
        End Try

        ' The starting point number comes from the drawing's point creation settings, not from the
        ' INI file, so cmdSave never stores it.
        txtPointNumber.Text = Doc.Settings.PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.ToString
        txtDescriptionPrefix.Text = ReadSetting("Road Stake Out", "Description Prefix", SettingsFile, "F")
        txtDescriptionSuffix.Text = ReadSetting("Road Stake Out", "Description Suffix", SettingsFile, "LOT/LOT")
        txtNamePrefix.Text = ReadSetting("Road Stake Out", "Name Prefix", SettingsFile, "LOTPTS_")
        txtElevationAdjustment.Text = ReadSetting("Road Stake Out", "Elevation Adjustment", SettingsFile, "-1.00")
        Dim AddStation As String = ReadSetting("Road Stake Out", "Add Station Desc", SettingsFile, "0")
        Dim AddOffset As String = ReadSetting("Road Stake Out", "Add Offset Desc", SettingsFile, "0")
        ' Any stored value other than "0" checks the box; cmdSave writes "0" or "1".
        If AddStation = "0" Then
            chkAddStationDesc.Checked = False
        Else
            chkAddStationDesc.Checked = True
        End If

        If AddOffset = "0" Then
            chkAddOffset.Checked = False
        Else
            chkAddOffset.Checked = True
        End If

        Dim PntStyle As String = ReadSetting("Road Stake Out", "Point Style", SettingsFile, "")
        Dim LablStyle1 As String = ReadSetting("Road Stake Out", "Label Style", SettingsFile, "")

        Dim IsPntStyle As Boolean = False
        Dim IsLablStyle1 As Boolean = False
        Dim ThisPntStyle As AecLand.AeccPointStyle
        ' Every point style name is added; if one equals the saved name it becomes the text,
        ' otherwise the first style is selected below.
        For Each ThisPntStyle In Doc.PointStyles
            cboPointStyle.Items.Add(ThisPntStyle.Name)
            If PntStyle = ThisPntStyle.Name Then
                cboPointStyle.Text = PntStyle
                IsPntStyle = True
            End If
        Next
        If IsPntStyle = False Then
            If Doc.PointStyles.Count > 0 Then cboPointStyle.SelectedIndex = 0
        End If

        Dim ThisPntLabelStyle As AecLand.AeccLabelStyle
        ' Same matching as for point styles: the saved label style wins if present, else the first
        ' one in the document.
        For Each ThisPntLabelStyle In Doc.PointLabelStyles
            cboPointLabelStyle.Items.Add(ThisPntLabelStyle.Name)
            If LablStyle1 = ThisPntLabelStyle.Name Then
                cboPointLabelStyle.Text = LablStyle1
                IsLablStyle1 = True
            End If
        Next
        If IsLablStyle1 = False Then
            If Doc.PointLabelStyles.Count > 0 Then cboPointLabelStyle.SelectedIndex = 0
        End If
    End Sub

    Private Sub optRoadElev_Profile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRoadElev_Profile.CheckedChanged
        ' CheckedChanged fires both when a radio gains and when it loses its check, so the list is
        ' reloaded only for the one being checked; EnableDisableFields still runs on both.
        If optRoadElev_Profile.Checked = True Then
            ' excludesurf False keeps existing-ground profiles in the list too.
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
            lblAECCObject.Text = "Profile:"
        End If
        EnableDisableFields()
    End Sub

    Private Sub optRoadElev_Surface_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRoadElev_Surface.CheckedChanged
        If optRoadElev_Surface.Checked = True Then
            Load_Surfaces(lstAECCObject)
            lblAECCObject.Text = "Surface:"
        End If
        EnableDisableFields()
    End Sub

    Private Sub EnableDisableFields()
        ' No None handler is shown; when None becomes checked, the option losing its check raises
        ' its own CheckedChanged, which brings the code here.
        lstAECCObject.Enabled = Not (optRoadElev_None.Checked)
        lblAECCObject.Enabled = Not (optRoadElev_None.Checked)
    End Sub

    Private Sub lstSites_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSites.SelectedIndexChanged
        ' Both dependent lists are emptied first, so a site with no alignments leaves no stale
        ' profile or surface choices.
        lstAligns.Items.Clear()
        lstAECCObject.Items.Clear()
        Load_SiteAlignments(lstSites.Text, lstAligns)
    End Sub

    Private Sub lstAligns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAligns.SelectedIndexChanged
        ' The object list is refilled to match the elevation source; the surface list does not
        ' depend on the alignment but is reloaded anyway.
        If optRoadElev_Profile.Checked = True Then
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
        ElseIf optRoadElev_Surface.Checked = True Then
            Load_Surfaces(lstAECCObject)
        Else
            lstAECCObject.Items.Clear()
        End If
    End Sub

    Public Sub Load_SiteAlignments(ByVal sitename As String, ByVal lst As ComboBox)
        lst.Items.Clear()
        Dim AeccAlignments As AecLand.AeccAlignments
        Dim AeccAlignmentsSiteless As AecLand.AeccAlignmentsSiteless
        Dim AeccAlignment As AecLand.AeccAlignment

        If sitename = "<Siteless>" Then
            AeccAlignmentsSiteless = Doc.AlignmentsSiteless
            For Each AeccAlignment In AeccAlignmentsSiteless
                lst.Items.Add(AeccAlignment.Name)
            Next
            If AeccAlignmentsSiteless.Count > 0 Then
                ' Selecting index 0 raises lstAligns_SelectedIndexChanged, which then fills the
                ' profile or surface list for that alignment.
                lst.SelectedIndex = 0
            End If
        Else
            ' Doc.Sites.Item looks the site up by name, so sitename must be the exact text of a
            ' site from LoadSites.
            AeccAlignments = Doc.Sites.Item(sitename).Alignments
            For Each AeccAlignment In AeccAlignments
                lst.Items.Add(AeccAlignment.Name)
            Next
            If AeccAlignments.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        End If
    End Sub

    Public Sub Load_Profiles(ByVal sitename As String, ByVal alignname As String, ByVal lst As ComboBox, ByVal excludesurf As Boolean)
        lst.Items.Clear()
        Dim AeccAlignments As AecLand.AeccAlignments
        Dim AeccAlignmentsSiteless As AecLand.AeccAlignmentsSiteless
        Dim AeccAlignment As AecLand.AeccAlignment
        Dim AeccProfiles As AecLand.AeccProfiles
        Dim AeccProfile As AecLand.AeccProfile
        Try
            ' With no alignments the sub leaves the list empty; any other failure, such as an
            ' alignment name not found, is swallowed by the Catch and leaves whatever was already
            ' added.
            If sitename = "<Siteless>" Then
                AeccAlignmentsSiteless = Doc.AlignmentsSiteless
                If AeccAlignmentsSiteless.Count > 0 Then
                    AeccAlignment = AeccAlignmentsSiteless.Item(alignname)
                Else
                    Exit Sub
                End If
            Else
                AeccAlignments = Doc.Sites.Item(sitename).Alignments
                If AeccAlignments.Count > 0 Then
                    AeccAlignment = AeccAlignments.Item(alignname)
                Else
                    Exit Sub
                End If
            End If

            AeccProfiles = AeccAlignment.Profiles

            For Each AeccProfile In AeccProfiles
                ' excludesurf True drops profiles of type existing-ground, keeping only the
                ' others.
                If excludesurf = True Then
                    If Not AeccProfile.Type = AecLand.AeccProfileType.aeccExistingGround Then
                        lst.Items.Add(AeccProfile.Name)
                    End If
                Else
                    lst.Items.Add(AeccProfile.Name)
                End If
            Next
            If AeccProfiles.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Load_Surfaces(ByVal lst As ComboBox)
        lst.Items.Clear()
        Dim AeccSurfaces As AecLand.AeccSurfaces
        AeccSurfaces = Doc.Surfaces
        Dim AeccSurface As AecLand.AeccSurface
        For Each AeccSurface In AeccSurfaces
            lst.Items.Add(AeccSurface.Name)
        Next
        ' Surfaces are document-wide, so this list ignores the site and alignment choices.
        If AeccSurfaces.Count > 0 Then
            lst.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdPickLotPts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPickLotPts.Click
        Dim xyz(2) As Double
        Dim ptnumtxt As String
        Dim ptnum As Long
        Dim desc_pre As String
        Dim desc_suf As String
        Dim x As Double
        Dim y As Double
        Dim station As Double
        Dim offset As Double
        Dim nmpre As String
        Dim elevadjust As Double
        Dim sideoffset As String
        Dim stationstring As String
        Dim SurfelevAtPt As Double
        Dim profelevatpt As Double
        Dim usefield_pre As String
        Dim stationdesc As Boolean
        Dim offsetdesc As Boolean
        Dim defdisp As String
        Dim usefield_suf As String
        Dim def_numeric As String
        Dim def_field As String
        Dim fieldstring As String
        Dim newpoint As AecLand.AeccPoint
        Dim editpoint As AecLand.AeccPoint

        aeccpts = Doc.Points
        ptnumtxt = txtPointNumber.Text
        ' Implicit String-to-Long conversion: a non-numeric point number throws here, before any
        ' check or prompt.
        ptnum = ptnumtxt
        ' Only new points need a free number; in edit mode the picked point keeps its own number.
        If chkEditRoadPoint.Checked = False Then
            If PtNumExists(ptnum) Then
                MsgBox("Point Number Already Exists!", MsgBoxStyle.Critical, "Error")
                Exit Sub
            End If
        End If

        ' This uses the same implicit conversion, so a non-numeric adjustment also throws before
        ' the form is hidden.
        elevadjust = txtElevationAdjustment.Text
        ' The form is hidden for the whole session so the user can pick in the drawing; it
        ' reappears only through other code.
        Me.Hide()
        desc_pre = txtDescriptionPrefix.Text
        desc_suf = txtDescriptionSuffix.Text
        stationdesc = chkAddStationDesc.Checked
        offsetdesc = chkAddOffset.Checked
        nmpre = txtNamePrefix.Text
        ' These hold the defaults offered at the prefix and suffix prompts; each pass updates them
        ' to the values last entered.
        usefield_pre = desc_pre
        usefield_suf = desc_suf
        ' def_numeric is the default answer for the "Show Dialogue Box" prompt; it starts as Y and
        ' then follows the last answer.
        def_numeric = "Y"
        def_field = "Y"
        Dim ThisAlign As AecLand.AeccAlignment

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = ace.DocumentManager.MdiActiveDocument.Editor


        Dim stopnow As Boolean = False


        ' Each pass places or edits one point; the loop is left only through Exit Sub when a pick
        ' is cancelled.
        While stopnow = False

            ' The alignment is resolved again on each pass from the current list texts.
            If lstSites.Text = "<Siteless>" Then
                ThisAlign = Doc.AlignmentsSiteless.Item(lstAligns.Text)
            Else
                ThisAlign = Doc.Sites.Item(lstSites.Text).Alignments.Item(lstAligns.Text)
            End If

            If chkEditRoadPoint.Checked = True Then 'editing an existing Lot Stakeout Point then
                ' PickCogo returns Nothing on cancel or when the picked object is not a COGO
                ' point, which ends the session.
                editpoint = PickCogo(vbCrLf & "Pick the existing Lot Stakeout Point -> ")
                If editpoint Is Nothing Then
                    stopnow = True
                    Exit Sub
                End If
                xyz(0) = editpoint.Easting
                xyz(1) = editpoint.Northing
                xyz(2) = 0.0#
            Else
                Dim pickptopt1 As New aei.PromptPointOptions(vbCrLf & "Pick a Road Stakeout Location Point -> ")
                ' AllowNone lets Enter return PromptStatus.None instead of OK, so Enter ends the
                ' session like Esc.
                pickptopt1.AllowNone = True
                Dim pickptres1 As aei.PromptPointResult = ed.GetPoint(pickptopt1)
                If Not pickptres1.Status = aei.PromptStatus.OK Then
                    stopnow = True
                    Exit Sub
                End If
                Dim RefPt1 As Autodesk.AutoCAD.Geometry.Point3d = pickptres1.Value
                xyz(0) = RefPt1.X
                xyz(1) = RefPt1.Y
                xyz(2) = 0.0#
            End If

            ' StationOffset fills station and offset through its ByRef arguments from the plan
            ' position; z is not used.
            Call ThisAlign.StationOffset(xyz(0), xyz(1), station, offset)
            ' Forcing to the centreline recomputes x,y at offset 0, but offset keeps the picked
            ' value, so the L/R side below still reflects where the user clicked.
            If chkForceCL.Checked = True Then
                Call ThisAlign.PointLocation(station, 0.0#, x, y)
                xyz(0) = x
                xyz(1) = y
                xyz(2) = 0.0#
            End If

            If optRoadElev_Profile.Checked = True Then
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    ' Elevation is the profile value at the station minus the adjustment; with
                    ' profile 102.50 and the default adjustment -1.00 the point gets 103.50.
                    profelevatpt = ThisAlign.Profiles.Item(lstAECCObject.Text).ElevationAt(station)
                    SurfelevAtPt = profelevatpt - elevadjust
                Else
                    SurfelevAtPt = 0.0#
                End If
            ElseIf optRoadElev_Surface.Checked = True Then
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    ' A surface result of exactly -99999.99 gives elevation 0 with no adjustment
                    ' applied.
                    SurfelevAtPt = Doc.Surfaces(lstAECCObject.Text).FindElevationAtXY(xyz(0), xyz(1))
                    If SurfelevAtPt <> -99999.99 Then
                        SurfelevAtPt = SurfelevAtPt - elevadjust
                    Else
                        SurfelevAtPt = 0.0#
                    End If
                Else
                    SurfelevAtPt = 0.0#
                End If
            Else
                SurfelevAtPt = 0.0#
            End If

            ' Offsets of zero or less are labelled L, positive ones R.
            If offset <= 0 Then
                sideoffset = "L"
            Else
                sideoffset = "R"
            End If
            ' VB takes the first Case that matches, and the ranges are tested from the highest
            ' down, so a boundary value such as 10 or 100 (after rounding to two places) falls into
            ' the upper range. Examples: 5 gives "0+005.00", 45.2 gives "0+045.20", 250 gives
            ' "0+250.00", 1234.5 gives "1+234.50". Negative stations and stations above 10000
            ' fall to Case Else and use the plain number.
            Dim rndstation As Double = Math.Round(station, 2, MidpointRounding.AwayFromZero)
            Select Case rndstation
                Case 1000 To 10000
                    stationstring = Mid(rndstation, 1, 1) & "+" & Format(rndstation - Mid(rndstation, 1, 1) * 1000, "000.00")
                Case 100 To 1000
                    ' These cases format the unrounded station while the Select tests the rounded
                    ' one; 99.996 rounds to 100.00, lands here, and formats as "0+100.00".
                    stationstring = "0+" & Format(station, "0.00")
                Case 10 To 100
                    stationstring = "0+0" & Format(station, "0.00")
                Case 0 To 10
                    stationstring = "0+00" & Format(station, "0.00")
                Case Else
                    stationstring = station
            End Select

            ' MyGetString returns "" for both an empty entry and a cancel, so either keeps the
            ' previous value; entered text comes back in upper case.
            desc_pre = MyGetString(vbCrLf & "Description Prefix <Hit ENTER to Accept <" & usefield_pre & "> : ")
            If desc_pre = "" Then desc_pre = usefield_pre

            desc_suf = MyGetString(vbCrLf & "Description Suffix <Hit ENTER to Accept <" & usefield_suf & "> : ")
            If desc_suf = "" Then desc_suf = usefield_suf


            ' Parts are joined with underscores; prefix F, offset -3, station 45.2, elevation
            ' 103.5 and suffix LOT/LOT give "F_L_0+045.20_103.500_LOT/LOT".
            fieldstring = ""
            If desc_pre <> "" Then
                fieldstring = desc_pre
            End If
            If offsetdesc = True Then
                fieldstring = fieldstring & "_" & sideoffset
            End If
            If stationdesc = True Then
                fieldstring = fieldstring & "_" & stationstring
            End If
            ' Only positive elevations are written, so the zero used for no profile, no surface or
            ' None leaves the elevation out.
            If SurfelevAtPt > 0.0# Then
                fieldstring = fieldstring & "_" & Format(SurfelevAtPt, "0.000")
            End If
            If desc_suf <> "" Then
                fieldstring = fieldstring & "_" & desc_suf
            End If

            Dim desc As String
            desc = fieldstring

            ' A lone "." stands in when every part was left out, so the description is never
            ' empty.
            If desc = "" Then desc = "."

            If chkEditRoadPoint.Checked = True Then 'editing an existing Lot Stakeout Point
                editpoint.Elevation = SurfelevAtPt
                ' An edited point is renamed from its own number, not from ptnum.
                editpoint.Name = nmpre & "_" & editpoint.Number
                editpoint.RawDescription = desc
                editpoint.Update()
                editpoint.LabelStyle = cboPointLabelStyle.Text
                editpoint.Style = cboPointStyle.Text
            Else
                ' ptnum grows by one each pass and can reach a number already in use, so it is
                ' checked again; a taken number is replaced by the drawing's next available one.
                If PtNumExists(ptnum) Then
                    MsgBox("This Point Number Exists, replacing with next Available Point Number in Database", MsgBoxStyle.Critical, "Error")
                    ptnum = Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value
                End If
                ' The drawing's next point number is set to ptnum immediately before Add, and the
                ' point name built below uses the same ptnum.
                Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value = ptnum
                newpoint = aeccpts.Add(xyz)
                newpoint.Elevation = SurfelevAtPt
                newpoint.Name = nmpre & "_" & ptnum
                newpoint.RawDescription = desc
                newpoint.Update()
                newpoint.LabelStyle = cboPointLabelStyle.Text
                newpoint.Style = cboPointStyle.Text
            End If


            defdisp = MyGetString(vbCrLf & "Show Dialogue Box Entry Screen <" & def_numeric & "> : ")
            If defdisp = "" Then defdisp = def_numeric


            ' Y opens the point edit dialog for the point just made or edited; the answer becomes
            ' the default for the next pass.
            If UCase(defdisp) = "Y" Then
                Dim frm As New frmLotStakeoutPtEdit
                If chkEditRoadPoint.Checked = True Then 'editing an existing Lot Stakeout Point
                    frm.point = editpoint
                Else
                    frm.point = newpoint
                End If
                frm.ShowDialog()
                frm.Dispose()
            End If
            ' The form fields are advanced so a later Save or reopen shows the last values used;
            ' ptnum also increases in edit mode, where it is not used.
            txtPointNumber.Text = ptnum + 1
            txtDescriptionPrefix.Text = desc_pre
            txtDescriptionSuffix.Text = desc_suf
            ptnum = ptnum + 1
            usefield_pre = txtDescriptionPrefix.Text
            usefield_suf = txtDescriptionSuffix.Text
            def_numeric = UCase(defdisp)
        End While
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Any exception from Find is taken to mean the number is free.
    ''' </summary>
    Private Function PtNumExists(ByVal PtNum As Integer) As Boolean
        Try
            If aeccpts.Find(PtNum) Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prompts for one entity and returns it as a COGO point, or Nothing on cancel or for any other
    ''' object type.
    ''' </summary>
    Private Function PickCogo(prompt As String) As AecLand.AeccPoint
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = ace.DocumentManager.MdiActiveDocument.Editor
        Dim peo As New aei.PromptEntityOptions(vbCrLf & prompt)
        Dim per As aei.PromptEntityResult = ed.GetEntity(peo)
        If Not per.Status = aei.PromptStatus.OK Then
            Return Nothing
        Else
            Dim ObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = per.ObjectId
            Dim atm As adt = ace.DocumentManager.MdiActiveDocument.Database.TransactionManager
            Using atm.StartTransaction
                Dim ent As ade = atm.GetObject(ObjectId, ado.ForRead, True)
                ' The AutoCAD ObjectId is mapped to its COM object through OldId so the Civil 3D
                ' type can be tested.
                Dim thisobject As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ObjectId.OldId)
                If TypeOf (thisobject) Is AecLand.AeccPoint Then
                    ' Returning inside Using disposes the transaction without Commit; the entity
                    ' was opened only for read.
                    Return thisobject
                Else
                    Return Nothing
                End If
            End Using

        End If
    End Function

    ''' <summary>
    ''' Any status other than OK yields "", which callers treat as "keep the default"; results are
    ''' upper-cased.
    ''' </summary>
    Private Function MyGetString(ByVal prompt As String) As String
        Dim pr As aei.PromptResult = ace.DocumentManager.MdiActiveDocument.Editor.GetString(vbCrLf & prompt)
        If Not pr.Status = aei.PromptStatus.OK Then
            Return ""
        End If
        Return UCase(pr.StringResult)
    End Function
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim SettingsFile As String
        Dim ThisDrawing As add = ceDatabase.GetCurDwg
        Try
            ' Unlike LoadSettings, saving stops with a message when the INI file cannot be found
            ' instead of continuing with an empty path.
            SettingsFile = adh.Current.FindFile("menusettings.ini", ThisDrawing, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Exception
            SettingsFile = ""
            MsgBox("Settings file menusettings.ini could not be found. Settings were not saved.", vbCritical, "Error")
            Exit Sub
        End Try


        Dim IniRdr As IniReader = New IniReader(SettingsFile)

        ' Section and key names match those read in LoadSettings, so a saved value is the next
        ' default.
        IniRdr.Write("Road Stake Out", "Description Prefix", txtDescriptionPrefix.Text)
        IniRdr.Write("Road Stake Out", "Description Suffix", txtDescriptionSuffix.Text)
        IniRdr.Write("Road Stake Out", "Name Prefix", txtNamePrefix.Text)
        IniRdr.Write("Road Stake Out", "Elevation Adjustment", txtElevationAdjustment.Text)
        IniRdr.Write("Road Stake Out", "Point Style", cboPointStyle.Text)
        IniRdr.Write("Road Stake Out", "Label Style", cboPointLabelStyle.Text)
        Dim sd As String
        Dim od As String
        ' Checkboxes are stored as "0"/"1"; LoadSettings treats anything but "0" as checked.
        If chkAddStationDesc.Checked = False Then sd = "0" Else sd = "1"
        If chkAddOffset.Checked = False Then od = "0" Else od = "1"
        IniRdr.Write("Road Stake Out", "Add Station Desc", sd)
        IniRdr.Write("Road Stake Out", "Add Offset Desc", od)

    End Sub
End Class
