' Stakes out road points along a Civil 3D alignment, then creates new COGO points or rewrites
' existing ones. Loading the form sets off a chain: filling the site list selects the first site,
' which fills the alignment list, and selecting an alignment fills the profile or surface list.
' The pick handler loops until a drawing prompt is cancelled. For each pick it finds the station
' and offset on the chosen alignment, works out an elevation, builds a description and writes the
' point. Default texts, flags and style names are read from menusettings.ini under "Road Stake
' Out" at load, and the Save button writes them back there.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.UiRoadway
Imports Autodesk.AECC.Interop.Roadway
Imports System.Windows.Forms.ListBox
Imports System.Windows.Forms.ComboBox
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports AeccDbMgd
Imports System.Windows.Forms

Public Class frmRoadStakeOut

    ''' <summary>
    ''' Set on form load from the active Civil 3D document; every lookup of sites, alignments,
    ''' surfaces, styles and point settings goes through it.
    ''' </summary>
    Public Doc As AeccDocument
    ''' <summary>
    ''' Point collection captured at load and used by PtNumExists; the pick handler uses its own
    ''' copy from Doc.Points to add points.
    ''' </summary>
    Dim aeccpts As AeccPoints

    ''' <summary>
    ''' Doc and aeccpts must be set before LoadSites and LoadSettings, since both read from the
    ''' document.
    ''' </summary>
    Private Sub frmRoadStakeOut_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Doc = ceApp.AeccCOMApp.ActiveDocument
        aeccpts = Doc.Points
        LoadSites()
        LoadSettings()

    End Sub

    ''' <summary>
    ''' "&lt;Siteless&gt;" is always the first entry, so SelectedIndex 0 exists even with no sites.
    ''' Selecting it fills the alignment list, and checking the profile option then loads profiles
    ''' for the first alignment.
    ''' </summary>
    Private Sub LoadSites()

        lstSites.Items.Clear()

        Dim aecsites As AeccSites
        aecsites = Doc.Sites

        Dim aecsite As AeccSite
        lstSites.Items.Add("<Siteless>")
        For Each aecsite In aecsites
            lstSites.Items.Add(aecsite.Name)
        Next
        lstSites.SelectedIndex = 0
        optRoadElev_Profile.Checked = True

    End Sub

    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click

        Me.Hide()

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        Dim db As Database = ceDatabase.GetCurDwg()
        Try
            ' If the help file can't be found or shown, the exception is swallowed and nothing is
            ' shown.
            Dim filename As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, filename, "set-lot-stakeout.htm")
        Catch ex As Exception 'Do Nothing
        End Try

    End Sub

    ''' <summary>
    ''' A missing entry (Nothing) gives defaultval; otherwise the stored text is returned as read.
    ''' </summary>
    Private Function ReadSetting(section As String, entry As String, filename As String, defaultval As String) As String

        Dim ini As Org.Mentalis.Files.IniReader
        ini = New Org.Mentalis.Files.IniReader(filename)
        Dim str As String
        Dim tmp As Object
        tmp = ini.ReadString(section, entry)

        If tmp = Nothing Then
            str = defaultval
        Else
            str = tmp
        End If
        Return str

    End Function

    ''' <summary>
    ''' If FindFile throws, filename becomes empty and each ReadSetting call falls back to its
    ''' default. The point number comes from the drawing, not the ini file.
    ''' </summary>
    Private Sub LoadSettings()

        Dim filename As String
        Dim db As Database = ceDatabase.GetCurDwg()
        Try
            filename = HostApplicationServices.Current.FindFile("menusettings.ini", db, FindFileHint.Default)
        Catch ex As Exception 'Do Nothing
            filename = ""
        End Try

        txtPointNumber.Text = Doc.Settings.PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.ToString
        txtDescriptionPrefix.Text = ReadSetting("Road Stake Out", "Description Prefix", filename, "F")
        txtDescriptionSuffix.Text = ReadSetting("Road Stake Out", "Description Suffix", filename, "LOT/LOT")
        txtNamePrefix.Text = ReadSetting("Road Stake Out", "Name Prefix", filename, "LOTPTS_")
        txtElevationAdjustment.Text = ReadSetting("Road Stake Out", "Elevation Adjustment", filename, "-1.00")

        Dim staKB As String
        Dim offKB As String
        staKB = ReadSetting("Road Stake Out", "Add Station Desc", filename, "0")
        offKB = ReadSetting("Road Stake Out", "Add Offset Desc", filename, "0")

        ' Any stored value other than "0" counts as checked, which matches the "0"/"1" written by
        ' cmdSave_Click.
        If staKB = "0" Then
            chkAddStationDesc.Checked = False
        Else
            chkAddStationDesc.Checked = True
        End If

        If offKB = "0" Then
            chkAddOffset.Checked = False
        Else
            chkAddOffset.Checked = True
        End If

        Dim StyleKB As String
        Dim LabelKB As String
        StyleKB = ReadSetting("Road Stake Out", "Point Style", filename, "")
        LabelKB = ReadSetting("Road Stake Out", "Label Style", filename, "")

        ' Every point style name is added to the combo. The saved name is selected only if it
        ' exists in the drawing; otherwise the first style is used, and an empty drawing leaves
        ' the combo blank.
        Dim styleFound As Boolean = False
        Dim style As AeccPointStyle
        For Each style In Doc.PointStyles
            cboPointStyle.Items.Add(style.Name)
            If StyleKB = style.Name Then
                cboPointStyle.Text = StyleKB
                styleFound = True
            End If
        Next
        If styleFound = False Then
            If Doc.PointStyles.Count > 0 Then
                cboPointStyle.SelectedIndex = 0
            End If
        End If

        ' Same rule as the point styles, applied to point label styles.
        Dim labelFound As Boolean = False
        Dim labelstyle As AeccLabelStyle
        For Each labelstyle In Doc.PointLabelStyles
            cboPointLabelStyle.Items.Add(labelstyle.Name)
            If LabelKB = labelstyle.Name Then
                cboPointLabelStyle.Text = LabelKB
                labelFound = True
            End If
        Next
        If labelFound = False Then
            If Doc.PointLabelStyles.Count > 0 Then
                cboPointLabelStyle.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this option is checked and when it is unchecked. Calling
    ''' EnableDisableFields outside the If is what disables the object list when the None option is
    ''' chosen, because None has no handler of its own.
    ''' </summary>
    Private Sub optRoadElev_Profile_CheckedChanged(sender As Object, e As EventArgs) Handles optRoadElev_Profile.CheckedChanged

        If optRoadElev_Profile.Checked Then
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
            lblAECCObject.Text = "Profile:"
        End If
        EnableDisableFields()

    End Sub

    ''' <summary>
    ''' As with the profile option, the surface list is refilled only on checking, while the enable
    ''' state is refreshed on both transitions.
    ''' </summary>
    Private Sub optRoadElev_Surface_CheckedChanged(sender As Object, e As EventArgs) Handles optRoadElev_Surface.CheckedChanged

        If optRoadElev_Surface.Checked Then
            Load_Surfaces(lstAECCObject)
            lblAECCObject.Text = "Surface:"
        End If
        EnableDisableFields()

    End Sub

    Private Sub EnableDisableFields()

        lstAECCObject.Enabled = Not optRoadElev_None.Checked
        lblAECCObject.Enabled = Not optRoadElev_None.Checked

    End Sub

    ''' <summary>
    ''' Clearing lstAECCObject here avoids leaving profiles from the old alignment shown. Setting
    ''' the new alignment's SelectedIndex in Load_SiteAlignments then raises
    ''' lstAligns_SelectedIndexChanged, which refills it.
    ''' </summary>
    Private Sub lstSites_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSites.SelectedIndexChanged

        lstAligns.Items.Clear()
        lstAECCObject.Items.Clear()
        Load_SiteAlignments(lstSites.Text, lstAligns)

    End Sub

    ''' <summary>
    ''' Refills the elevation-object list for the newly selected alignment, following whichever
    ''' elevation option is checked; with None it is just emptied.
    ''' </summary>
    Private Sub lstAligns_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAligns.SelectedIndexChanged

        If optRoadElev_Profile.Checked Then
            Load_Profiles(lstSites.Text, lstAligns.Text, lstAECCObject, False)
        ElseIf optRoadElev_Surface.Checked Then
            Load_Surfaces(lstAECCObject)
        Else
            lstAECCObject.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Siteless alignments come from Doc.AlignmentsSiteless; any other name is looked up as a site
    ''' by its exact name. The first alignment is selected when there is one.
    ''' </summary>
    Sub Load_SiteAlignments(sitename As String, lst As ComboBox)

        lst.Items.Clear()

        Dim aecalignments As AeccAlignments
        If sitename = "<Siteless>" Then
            Dim alignsiteless As AeccAlignmentsSiteless
            alignsiteless = Doc.AlignmentsSiteless
            Dim aecalign As AeccAlignment
            For Each aecalign In alignsiteless
                lst.Items.Add(aecalign.Name)
            Next
            If alignsiteless.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        Else

            aecalignments = Doc.Sites.Item(sitename).Alignments

            Dim aecalign As AeccAlignment
            For Each aecalign In aecalignments
                lst.Items.Add(aecalign.Name)
            Next
            If aecalignments.Count > 0 Then
                lst.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Profiles are listed for the named alignment. When excludesurf is True, existing-ground
    ''' profiles are skipped. Any failure, such as an alignment name not found, is swallowed and
    ''' leaves the list as filled so far.
    ''' </summary>
    Sub Load_Profiles(sitename As String, alignname As String, lst As ComboBox, excludesurf As Boolean)

        lst.Items.Clear()

        Dim aecalign As AeccAlignment
        Dim aecprofiles As AeccProfiles
        Dim aecprofile As AeccProfile

        Try
            If sitename = "<Siteless>" Then
                Dim aecalignsiteless As AeccAlignmentsSiteless
                aecalignsiteless = Doc.AlignmentsSiteless
                If aecalignsiteless.Count > 0 Then
                    aecalign = aecalignsiteless.Item(alignname)
                Else
                    Exit Sub
                End If
            Else
                Dim aecaligns As AeccAlignments
                aecaligns = Doc.Sites.Item(sitename).Alignments
                If aecaligns.Count > 0 Then
                    aecalign = aecaligns.Item(alignname)
                Else
                    Exit Sub
                End If
            End If
            aecprofiles = aecalign.Profiles
            For Each aecprofile In aecprofiles
                If excludesurf = True Then
                    If aecprofile.Type <> AeccProfileType.aeccExistingGround Then
                        lst.Items.Add(aecprofile.Name)
                    End If
                Else
                    lst.Items.Add(aecprofile.Name)
                End If
            Next
            If aecprofiles.Count > 0 Then
                lst.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Lists every surface in the drawing, whichever alignment is selected, and selects the first
    ''' one when there is any.
    ''' </summary>
    Sub Load_Surfaces(lst As ComboBox)

        lst.Items.Clear()

        Dim aecsurfs As AeccSurfaces
        aecsurfs = Doc.Surfaces

        Dim aecsurf As AeccSurface
        For Each aecsurf In aecsurfs
            lst.Items.Add(aecsurf.Name)
        Next
        If aecsurfs.Count > 0 Then
            lst.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Main stakeout loop. The settings are read once, and then each pass handles one point until a
    ''' point or entity prompt is cancelled.
    ''' </summary>
    Private Sub cmdPickLotPts_Click(sender As Object, e As EventArgs) Handles cmdPickLotPts.Click

        Dim ucs_pt(0 To 2) As Double
        Dim ptname As String
        Dim aecpts As AeccPoints
        aecpts = Doc.Points
        Dim ptnum As Long
        Dim desstart As String
        Dim desendl As String
        Dim myvar As String
        Dim CL_Dist As Double
        Dim Off_Dist As Double
        ' Implicit conversion: a non-numeric point number throws here, before any check.
        ptnum = txtPointNumber.Text
        ' Only new-point mode rejects a taken number up front. Edit mode reuses existing points
        ' and never adds one.
        If Not chkEditRoadPoint.Checked Then
            If PtNumExists(ptnum) = True Then
                MsgBox("Point Number Already Exists!", vbCritical, "Error")
                Exit Sub
            End If
        End If

        ' A non-numeric adjustment throws here, before the dialog is hidden.
        Dim elevadj As Double = txtElevationAdjustment.Text
        Me.Hide()

        desstart = txtDescriptionPrefix.Text
        desendl = txtDescriptionSuffix.Text
        Dim sitedest As String
        Dim addsta As Boolean = chkAddStationDesc.Checked
        Dim addoff As Boolean = chkAddOffset.Checked
        ptname = txtNamePrefix.Text
        ' starter and endler hold the defaults offered at the prefix and suffix prompts. After
        ' each pass they take the values last used.
        Dim starter As String = desstart
        Dim endler As String = desendl
        ' gotsta is the default answer to the "show dialogue" prompt. It starts as "Y" and then
        ' remembers the previous answer.
        Dim gotsta As String = "Y"
        Dim creatept As String = "Y"

        Dim campt As AeccPoint
        Dim BnPpts As AeccPoint

        Dim BnPspot As AeccAlignment

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim exitfunc As Boolean = False
        Do Until exitfunc = True

            ' The alignment is looked up by the texts in the site and alignment lists on every
            ' pass.
            If lstSites.Text = "<Siteless>" Then
                BnPspot = Doc.AlignmentsSiteless.Item(lstAligns.Text)
            Else
                BnPspot = Doc.Sites.Item(lstSites.Text).Alignments.Item(lstAligns.Text)
            End If

            ' In edit mode the location comes from an existing COGO point's easting and northing.
            ' Picking something that isn't a COGO point, or cancelling, ends the command.
            If chkEditRoadPoint.Checked = True Then
                Dim prompt As String = vbCrLf & "Pick the existing Lot Stakeout Point -> "
                campt = PickCogo(prompt)
                If campt Is Nothing Then
                    exitfunc = True
                    Exit Sub
                End If
                ucs_pt(0) = campt.Easting
                ucs_pt(1) = campt.Northing
                ucs_pt(2) = 0

            Else

                Dim pr As PromptPointResult
                Dim ppo As New PromptPointOptions(vbCrLf & "Pick a Road Stakeout Location Point -> ")
                ' With AllowNone, pressing Enter returns a non-OK status, so Enter ends the loop
                ' as well as Esc.
                ppo.AllowNone = True
                pr = ed.GetPoint(ppo)

                If pr.Status <> PromptStatus.OK Then
                    exitfunc = True
                    Exit Sub
                End If

                Dim pt As Point3d = pr.Value
                ucs_pt(0) = pt.X
                ucs_pt(1) = pt.Y
                ucs_pt(2) = 0

            End If

            Dim CL_dist_forced As Double
            Dim Off_dist_forced As Double

            ' Converts the picked easting and northing into station (CL_Dist) and signed offset
            ' (Off_Dist) along the alignment. Both are ByRef outputs.
            BnPspot.StationOffset(ucs_pt(0), ucs_pt(1), CL_Dist, Off_Dist)

            ' Forcing to centreline asks for the location at the same station with offset 0, and
            ' writes the returned coordinates over ucs_pt. The point is therefore placed on the
            ' alignment, while Off_Dist still holds the picked offset used for the side letter.
            If chkForceCL.Checked = True Then
                BnPspot.PointLocation(CL_Dist, 0, CL_dist_forced, Off_dist_forced)
                ucs_pt(0) = CL_dist_forced
                ucs_pt(1) = Off_dist_forced
                ucs_pt(2) = 0
            End If

            Dim profelev As Double
            Dim minusfindelev As Double
            ' The elevation is the source value minus elevadj. For example, a profile elevation of
            ' 100.00 with the default adjustment of -1.00 gives 101.00. The profile is sampled at
            ' the station, but the surface is sampled at ucs_pt, which is the forced centreline
            ' location when chkForceCL is set.
            If optRoadElev_Profile.Checked = True Then
                ' An empty or "None" selection gives elevation 0, the same as the None option.
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    profelev = BnPspot.Profiles.Item(lstAECCObject.Text).ElevationAt(CL_Dist)
                    minusfindelev = profelev - elevadj
                Else
                    minusfindelev = 0.0
                End If
            ElseIf optRoadElev_Surface.Checked = True Then
                If lstAECCObject.Text <> "None" And lstAECCObject.Text <> "" Then
                    profelev = Doc.Surfaces(lstAECCObject.Text).FindElevationAtXY(ucs_pt(0), ucs_pt(1))
                    ' When the surface returns -99999.99, the elevation is 0, as with no object.
                    If profelev <> -99999.99 Then
                        minusfindelev = profelev - elevadj
                    Else
                        minusfindelev = 0.0
                    End If
                Else
                    minusfindelev = 0.0
                End If
            Else
                minusfindelev = 0.0
            End If

            ' A zero offset counts as left. For example, -3.2 gives "L", 0 gives "L" and 0.5 gives
            ' "R".
            If Off_Dist <= 0.0 Then
                sitedest = "L"
            Else
                sitedest = "R"
            End If

            ' Stations are written as "thousands+remainder". For example, 5.25 gives "0+005.25",
            ' 45.1 gives "0+045.10", 250 gives "0+250.00" and 1234.5 gives "1+234.50". The ranges
            ' are tested from the highest down on the station rounded to two places, so a bound
            ' such as 10 or 100 takes the upper range. Negative stations and stations above 10000
            ' fall to Case Else and come out as plain number text.
            Dim rndsta As Double = Math.Round(CL_Dist, 2, MidpointRounding.AwayFromZero)
            Select Case rndsta
                Case 1000.0 To 10000.0
                    ' The station is between 1000 and 10000 here, so the first character of its
                    ' text is the thousands digit. For 1234.5 that digit is "1", and 1234.5 - 1000 =
                    ' 234.5 formats as "234.50"; 1005 gives "1+005.00".
                    myvar = Mid(rndsta, 1, 1) & "+" & Microsoft.VisualBasic.Strings.Format(rndsta - Mid(rndsta, 1, 1) * 1000, "000.00")
                Case 100.0 To 1000.0
                    ' These ranges format the unrounded station with "0.00", which rounds to two
                    ' places. Only the fixed "0+", "0+0" or "0+00" text pads it to three whole
                    ' digits.
                    myvar = "0+" & Microsoft.VisualBasic.Strings.Format(CL_Dist, "0.00")
                Case 10.0 To 100.0
                    myvar = "0+0" & Microsoft.VisualBasic.Strings.Format(CL_Dist, "0.00")
                Case 0.0 To 10.0
                    myvar = "0+00" & Microsoft.VisualBasic.Strings.Format(CL_Dist, "0.00")
                Case Else
                    myvar = CL_Dist
            End Select

            ' MyGetString upper-cases the reply and returns "" on Enter or Esc, so an empty reply
            ' keeps the previous prefix. Cancelling here does not end the loop.
            desstart = MyGetString(vbCrLf & "Description Prefix <Hit ENTER to Accept <" & starter & "> : ")
            If desstart = "" Then
                desstart = starter
            End If

            desendl = MyGetString(vbCrLf & "Description Suffix <Hit ENTER to Accept <" & endler & "> : ")
            If desendl = "" Then
                desendl = endler
            End If

            ' Parts are joined with "_" in a fixed order: prefix, side, station, elevation,
            ' suffix. For example, with the defaults and both flags on:
            ' "F_L_0+045.10_101.000_LOT/LOT". An elevation of 0 or below is left out. With an
            ' empty prefix the text starts with "_".
            Dim description As String = ""
            If desstart <> "" Then description = desstart
            If addoff = True Then description = description & "_" & sitedest
            If addsta = True Then description = description & "_" & myvar
            If minusfindelev > 0 Then description = description & "_" & Microsoft.VisualBasic.Strings.Format(minusfindelev, "0.000")
            If desendl <> "" Then description = description & "_" & desendl

            ' An entirely empty description is stored as ".".
            Dim desc As String = Description
            If desc = "" Then desc = "."

            ' In edit mode the picked point keeps its number. Its name becomes the prefix plus
            ' that number, and the elevation, description and styles are overwritten. Styles are
            ' assigned by name after Update.
            If chkEditRoadPoint.Checked = True Then

                campt.Elevation = minusfindelev
                campt.Name = ptname & "_" & campt.Number
                campt.RawDescription = desc
                campt.Update()
                campt.LabelStyle = cboPointLabelStyle.Text
                campt.Style = cboPointStyle.Text

            Else

                ' The number is checked again on each pass because ptnum has been incremented
                ' since the first check. If it is taken, the drawing's own next number is used
                ' instead.
                If PtNumExists(ptnum) = True Then

                    MsgBox("This Point Number Exists, replacing with next Available Point Number in Database", vbCritical, "Error")
                    ptnum = Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value

                End If

                ' The drawing's next point number is set to ptnum just before Add, and the same
                ' ptnum is used in the new point's name.
                Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value = ptnum
                BnPpts = aecpts.Add(ucs_pt)
                BnPpts.Elevation = minusfindelev
                BnPpts.Name = ptname & "_" & ptnum
                BnPpts.RawDescription = desc
                BnPpts.Update()
                BnPpts.LabelStyle = cboPointLabelStyle.Text
                BnPpts.Style = cboPointStyle.Text

            End If

            ' Only "Y" (in any case) opens the point edit dialog for the point just written. The
            ' answer becomes the default offered on the next pass.
            creatept = MyGetString(vbCrLf & "Show Dialogue Box Entry Screen <" & gotsta & "> : ")
            If creatept = "" Then creatept = gotsta
            If UCase(creatept) = "Y" Then

                Dim aeccPtEdit As New frmLotStakeoutPtEdit
                If chkEditRoadPoint.Checked = True Then
                    aeccPtEdit.point = campt
                Else
                    aeccPtEdit.point = BnPpts
                End If
                aeccPtEdit.ShowDialog()
                aeccPtEdit.Dispose()

            End If

            ' The number, prefix and suffix fields are updated so the dialog shows the values last
            ' used. ptnum also advances in edit mode, where no number is consumed.
            txtPointNumber.Text = ptnum + 1
            txtDescriptionPrefix.Text = desstart
            txtDescriptionSuffix.Text = desendl
            ptnum = ptnum + 1
            starter = txtDescriptionPrefix.Text
            endler = txtDescriptionSuffix.Text
            gotsta = UCase(creatept)

        Loop

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Any exception from Find is treated as "not found", so this returns True only when Find
    ''' returns a point.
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
    ''' Returns the selected entity as a COGO point through the COM document, converting the
    ''' ObjectId via its OldId. Nothing is returned on cancel or when the entity is not an
    ''' AeccPoint.
    ''' </summary>
    Private Function PickCogo(prompt As String) As AeccPoint

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim ent As PromptEntityResult
        Dim entlocation As New PromptEntityOptions(vbCrLf & prompt)
        Dim ptid As ObjectId
        Dim obj As Object
        Dim aecpt As AeccPoint
        ent = ed.GetEntity(entlocation)

        If ent.Status <> PromptStatus.OK Then
            Return Nothing
        Else
            ptid = ent.ObjectId
            Dim tm As TransactionManager = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager
            Using lTrans As Transaction = tm.StartTransaction
                Dim obe As Entity = tm.GetObject(ptid, OpenMode.ForRead, True)
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ptid.OldId)
                If TypeOf (obj) Is AeccPoint Then
                    aecpt = obj
                Else
                    Return Nothing
                End If
            End Using
        End If

        Return aecpt

    End Function

    ''' <summary>
    ''' Used for every free-text prompt in the loop. Replies come back upper-cased, and a non-OK
    ''' status returns "".
    ''' </summary>
    Private Function MyGetString(ByVal prompt As String) As String

        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim pr As PromptResult = ed.GetString(vbCrLf & prompt)
        If pr.Status <> PromptStatus.OK Then
            Return ""
        Else
            Return UCase(pr.StringResult)
        End If

    End Function

    ''' <summary>
    ''' Writes the same keys that LoadSettings reads, so a saved value becomes the default next
    ''' time. If the ini file cannot be found, nothing is written.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Dim filename As String
        Dim db As Database = ceDatabase.GetCurDwg()
        Try
            filename = HostApplicationServices.Current.FindFile("menusettings.ini", db, FindFileHint.Default)
        Catch ex As Exception 'Do Nothing
            filename = ""
            MsgBox("Settings file menusettings.ini could not be found. Settings were not saved.", vbCritical, "Error")
            Exit Sub
        End Try

        Dim ini As Org.Mentalis.Files.IniReader
        ini = New Org.Mentalis.Files.IniReader(filename)

        ini.Write("Road Stake Out", "Description Prefix", txtDescriptionPrefix.Text)
        ini.Write("Road Stake Out", "Description Suffix", txtDescriptionSuffix.Text)
        ini.Write("Road Stake Out", "Name Prefix", txtNamePrefix.Text)
        ini.Write("Road Stake Out", "Elevation Adjustment", txtElevationAdjustment.Text)
        ini.Write("Road Stake Out", "Point Style", cboPointStyle.Text)
        ini.Write("Road Stake Out", "Label Style", cboPointLabelStyle.Text)

        Dim staKB As String
        Dim offKB As String

        ' Checkboxes are stored as "0" or "1". LoadSettings reads anything other than "0" as
        ' checked.
        If chkAddStationDesc.Checked = False Then
            staKB = "0"
        Else
            staKB = "1"
        End If

        If chkAddOffset.Checked = False Then
            offKB = "0"
        Else
            offKB = "1"
        End If

        ini.Write("Road Stake Out", "Add Station Desc", staKB)
        ini.Write("Road Stake Out", "Add Offset Desc", offKB)

    End Sub

End Class
