' Runs a lot stakeout session for a Civil 3D drawing through the AutoCAD .NET editor and the Civil
' 3D COM interop. The pick command loops once per point. Each pass takes a location and an
' elevation from one of four sources (a design point, a surface, none, or a picked object), adds
' the elevation adjustment, and asks for a description prefix and suffix. It then creates a new
' point or edits a picked one, optionally opens the point edit dialog, and advances the point
' number and defaults for the next pass. Form defaults come from menusettings.ini when the form
' loads and are written back by the save button. Doc and aeccpts are shared state that must be set
' before the pick and lookup helpers run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Imports ac = Autodesk.AutoCAD.Interop
Imports ad = Autodesk.AECC.Interop

Public Class frmLotStakeout

    ''' <summary>
    ''' Assigned from the active Civil 3D document in the Load handler. Every point, surface, style
    ''' and settings call goes through it, so the form must be loaded before any button is used.
    ''' </summary>
    Public Doc As ad.UiLand.AeccDocument

    ''' <summary>
    ''' Assigned at the start of the pick click handler and read by PtNumExists, so number lookups
    ''' only work once that handler has started.
    ''' </summary>
    Dim aeccpts As Autodesk.AECC.Interop.Land.AeccPoints

    Private Sub cmdPickLotPts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickLotPts.Click

        Dim AeccCogoPoint, Ptsnew As ad.Land.AeccPoint
        Dim AeccCogoPoint1 As ad.Land.AeccPoint
        Dim SurfItems As ad.Land.AeccSurfaces
        Dim SurfItem As ad.Land.AeccSurface

        aeccpts = Doc.Points

        Dim returnFields(0) As Integer
        Dim returnValues(0) As Object
        Dim ptloc(2) As Double  'pt location array for newly created point
        Dim PtElev As Double    'Boreing Elevation
        Dim FinalElev As Double 'Elev At Boring point + Minimum Height

        returnFields(0) = 0
        returnValues(0) = "TEXT"

        Dim Descrip, NamePrefix As String
        Dim Desc_Prefix, Desc_Suf As String
        Dim PointNumber As Long
        Dim SurfElev As Double
        Dim MinHgt As Double

        Dim acText, acText1 As ac.Common.AcadText


        Dim DefaultDescPrefix As String                 'Default info to start with
        Dim DefaultDescSuffix As String
        Dim ShowDialogDefault As String = "Y"
        ' Holds the answer to the per-point dialog prompt. Its default carries from one pass to
        ' the next through ShowDialogDefault.
        Dim ShowDialog As String = "Y"                  'This is for the prompting user (Yes,All,Each,No)
        Dim PtID As Object                              'This is for the prompting user
        Dim doneList As ac.AcadSelectionSet

        ' Validation runs while the form is still visible, so a bad number returns the user to the
        ' form instead of the drawing.
        If Not IsNumeric(txtPointNumber.Text) Then
            MsgBox("Point Number must be specified, and must be numeric")
            Exit Sub
        End If
        PointNumber = CLng(txtPointNumber.Text)
        ' In edit mode the picked point keeps its own number, so an existing typed number is not
        ' an error there.
        If Not chkEditLotPoint.Checked AndAlso PtNumExists(PointNumber) Then
            MsgBox("Point Number Already Exists!", MsgBoxStyle.Critical, "Error")
            Exit Sub
        End If
        ' The modal-less form is hidden so the user can pick in the drawing editor for the rest of
        ' the session.
        Me.Hide()
        Desc_Prefix = txtDescriptionPrefix.Text
        Desc_Suf = txtDescriptionSuffix.Text
        NamePrefix = txtNamePrefix.Text
        ' Added to every elevation below. CDbl throws on non-numeric text. The settings default is
        ' -1.00.
        MinHgt = CDbl(txtElevationAdjustment.Text)
        'first, get our prompts to come up with the prefix
        DefaultDescPrefix = Desc_Prefix
        DefaultDescSuffix = Desc_Suf

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim boo = False
        ' Each pass places or edits one point. The loop is left through OuttaHere when any pick or
        ' prompt is cancelled.
        Do Until boo = True

            'Get DescriptionPrefix
            Desc_Prefix = txtDescriptionPrefix.Text

            Desc_Suf = txtDescriptionSuffix.Text

            ' In edit mode the location comes from the existing point. The elevation branches
            ' below then skip their own location picks and only supply an elevation.
            If chkEditLotPoint.Checked Then
                'Pick Point from Drawing for Editing(use entsel)
                AeccCogoPoint = PickCogo(vbCrLf & "Pick the existing Lot Stakeout Point -> ")

                If Not AeccCogoPoint Is Nothing Then
                Else
                    'User canceled point select
                    boo = True
                    GoTo OuttaHere
                End If

                ptloc(0) = AeccCogoPoint.Easting
                ptloc(1) = AeccCogoPoint.Northing
                ptloc(2) = 0.0

            End If

            ' A design point supplies both position and elevation. In edit mode only its elevation
            ' is used, so the edited point is not moved.
            If optLotElev_AECCPoint.Checked Then 'this an Aecc CogoPoint you will pick from a drawing
                AeccCogoPoint1 = PickCogo(vbCrLf & "Pick a Design Lot Grading Point -> ")
                If Not AeccCogoPoint1 Is Nothing Then
                    If Not chkEditLotPoint.Checked Then
                        ptloc(0) = AeccCogoPoint1.Easting
                        ptloc(1) = AeccCogoPoint1.Northing
                        ptloc(2) = 0.0
                    End If
                    PtElev = AeccCogoPoint1.Elevation
                Else
                    'User canceled point select
                    boo = True
                    GoTo OuttaHere
                End If
            ElseIf optLotElev_Surface.Checked Then 'this is a surface
                ' The location is picked only when creating. In edit mode the surface is sampled
                ' under the existing point's easting and northing.
                If Not chkEditLotPoint.Checked Then
                    Dim opt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf + "Pick a Surface Point -> ")
                    opt.AllowNone = True
                    Dim res As PromptPointResult = ed.GetPoint(opt)

                    If res.Status = PromptStatus.OK Then
                        Dim pt As Point3d
                        pt = res.Value
                        ptloc(0) = pt.X
                        ptloc(1) = pt.Y
                        ptloc(2) = 0.0
                    Else
                        'User canceled point select
                        boo = True
                        GoTo OuttaHere
                    End If
                End If

                ' A blank surface list text means no surface was found or chosen. The session ends
                ' rather than sampling nothing.
                If lstSurfs.Text = "" Then
                    MsgBox("Surface Name InValid!", MsgBoxStyle.Critical, "Error")
                    GoTo OuttaHere
                End If

                SurfItems = Doc.Surfaces
                SurfItem = SurfItems.Item(lstSurfs.Text)

                ' Exactly -99999.99 from FindElevationAtXY is mapped to 0 below. Any other value
                ' is used as the point's elevation.
                SurfElev = SurfItem.FindElevationAtXY(ptloc(0), ptloc(1))
                If SurfElev <> -99999.99 Then
                    PtElev = SurfElev
                Else
                    PtElev = 0.0
                End If

            ElseIf optLotElev_None.Checked Then
                ' With no elevation source, PtElev is forced to 0, so the final elevation equals
                ' the adjustment alone, e.g. -1.00.
                If Not chkEditLotPoint.Checked Then
                    Dim opt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf + "Pick a Stakeout Point -> ")

                    Dim res As PromptPointResult = ed.GetPoint(opt)

                    If res.Status = PromptStatus.OK Then
                        Dim pt As Point3d
                        pt = res.Value
                        ptloc(0) = pt.X
                        ptloc(1) = pt.Y
                        ptloc(2) = 0.0
                    Else
                        'User canceled point select
                        boo = True
                        GoTo OuttaHere
                    End If
                End If
                PtElev = 0.0
            ElseIf optLotElev_PickOther.Checked Then
                ' PickHeight writes ptloc and PtElev by reference. In edit mode the new ptloc is
                ' never applied to the existing point, so only the elevation changes.
                If Not PickHeight("Pick Item to grab elevation from", ptloc, PtElev) Then
                    boo = True
                    GoTo OuttaHere
                End If
            End If

            ' Example: surface elevation 100.50 with adjustment -1.00 gives 99.50.
            FinalElev = PtElev + MinHgt

            ' Cancelled picks jump past this test, so the real gate is the elevation. A source at
            ' or below -9999.0 skips creation and loops for another pick.
            If Not boo And PtElev > -9999.0 Then

                ' MyGetString upper-cases the reply and returns an empty string on Enter or
                ' cancel, so either keeps the previous prefix.
                Desc_Prefix = MyGetString(vbCrLf & "Description Prefix <Hit ENTER to Accept <" & DefaultDescPrefix & "> : ")
                If Desc_Prefix = "" Then Desc_Prefix = DefaultDescPrefix

                ' Removes any COM selection set named TEXT left from an earlier pass. A missing
                ' set raises an error that is ignored.
                Try
                    'this other suffix grabber line of code will raise an error if the SelectionSet name
                    'either doesn't exist or if no objects were selected
                    Doc.SelectionSets.Item("TEXT").Delete()
                Catch
                    'don't care if an error occurs here, move on
                End Try

                ed.WriteMessage(vbCrLf & "Select Description Suffix Text <or hit ENTER to Type> ->")

                'create the filter for acText
                Dim filString(0) As TypedValue
                ' Filters on DXF entity type TEXT, so only single-line text can be chosen as the
                ' suffix, not MText.
                filString(0) = New TypedValue(DxfCode.Start, "TEXT")
                Dim SSfil As SelectionFilter = New SelectionFilter(filString)

                Dim SSopt As PromptSelectionOptions = New PromptSelectionOptions()
                SSopt.MessageForAdding = "Please Select:"
                SSopt.AllowDuplicates = True

                ' Pressing Enter with nothing selected gives a non-OK status, which falls through
                ' to the typed-suffix prompt below.
                Dim SSres As PromptSelectionResult = ed.GetSelection(SSopt, SSfil)

                If SSres.Status = PromptStatus.OK Then

                    Dim doc1 As Document = Application.DocumentManager.MdiActiveDocument
                    Dim Ac_db As Database = doc1.Database
                    Dim Ac_tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Ac_db.TransactionManager

                    Dim ids As SelectionSet = SSres.Value
                    Dim idArray As ObjectId() = ids.GetObjectIds()

                    ' Selected texts are joined with a slash in selection order, e.g. texts LOT
                    ' and 12 give LOT/12.
                    Using myT As Transaction = Ac_tm.StartTransaction()
                        Try
                            ' The previous suffix is cleared first, so the joined text fully
                            ' replaces it. If a read fails, the catch keeps whatever was joined so
                            ' far.
                            Desc_Suf = ""
                            For Each idItem As ObjectId In idArray
                                Dim acDBText3 As DBText = Ac_tm.GetObject(idItem, OpenMode.ForRead)
                                If Desc_Suf = "" Then
                                    Desc_Suf = acDBText3.TextString
                                Else
                                    Desc_Suf = Desc_Suf & "/" & acDBText3.TextString
                                End If
                            Next
                            myT.Commit()
                        Catch
                        End Try
                    End Using

                Else

                    Desc_Suf = MyGetString(vbCrLf & "Description Suffix <Hit ENTER to Accept <" & DefaultDescSuffix & "> : ")

                    If Desc_Suf = "" Then
                        Desc_Suf = DefaultDescSuffix
                    End If
                End If

                ' Prefix and suffix are joined with no separator, e.g. F and LOT/LOT give
                ' FLOT/LOT.
                Descrip = Desc_Prefix & Desc_Suf

                ' A description is never left empty. A lone period stands in when both parts are
                ' blank.
                If Descrip = "" Then
                    Descrip = "."
                End If

                'Now Create the Cogopoint


                If chkEditLotPoint.Checked Then
                    'editing existing lot stakeout point
                    With AeccCogoPoint
                        .Elevation = FinalElev
                        ' The name uses the picked point's own number, e.g. prefix LOTPTS_ and
                        ' number 57 give LOTPTS__57, since the default prefix already ends in an
                        ' underscore.
                        .Name = NamePrefix & "_" & AeccCogoPoint.Number
                        .RawDescription = Descrip
                        ' Update is called after the elevation, name and description are set and
                        ' before the styles are assigned, the same order as the create branch.
                        .Update()
                        .LabelStyle = cboPointLabelStyle.Text
                        .Style = cboPointStyle.Text
                    End With
                Else
                    'creating new lot stakeout point
                    If PtNumExists(PointNumber) Then
                        MsgBox("This Point Number Exists, replacing with next Available Point Number in Database", MsgBoxStyle.Critical, "Error")
                        PointNumber = Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value
                    End If
                    ' The creation setting is set before Add so the new point takes this number.
                    Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value = PointNumber
                    Ptsnew = aeccpts.Add(ptloc)

                    With Ptsnew
                        .Elevation = FinalElev
                        .Name = NamePrefix & "_" & PointNumber
                        .RawDescription = Descrip
                        .Update()
                        .LabelStyle = cboPointLabelStyle.Text
                        .Style = cboPointStyle.Text
                    End With
                End If

                'new feature 8/18/12
                ShowDialog = MyGetString(vbCrLf & "Show Dialogue Box Entry Screen <" & ShowDialogDefault & "> : ")

                If ShowDialog = "" Then ShowDialog = ShowDialogDefault

                ' Any reply other than Y, including cancel with a default of N, skips the dialog.
                If UCase(ShowDialog) = "Y" Then
                    ' The dialog edits the point just created or edited, and it is modal, so the
                    ' loop waits until it closes.
                    Dim ptEditForm As New frmLotStakeoutPtEdit
                    If chkEditLotPoint.Checked Then
                        ptEditForm.point = AeccCogoPoint
                    Else
                        ptEditForm.point = Ptsnew
                    End If
                    ptEditForm.ShowDialog()
                Else
                    'continue on
                End If
                ' The form fields are refreshed so the values survive into the next Show of the
                ' hidden form. The number advances in edit mode as well.
                txtPointNumber.Text = (PointNumber + 1)
                txtDescriptionPrefix.Text = Desc_Prefix
                txtDescriptionSuffix.Text = Desc_Suf

                PointNumber = PointNumber + 1
                ' Defaults for the next pass become this pass's accepted prefix and suffix,
                ' including a suffix built from selected text.
                DefaultDescPrefix = txtDescriptionPrefix.Text
                DefaultDescSuffix = txtDescriptionSuffix.Text

                ShowDialogDefault = UCase(ShowDialog)

            End If

        Loop

OuttaHere:
        ' The form is hidden, not closed, so its field values and Doc persist for the next
        ' session.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Finds the point by number in the collection cached in aeccpts. Any exception from the lookup
    ''' is treated as the number not existing.
    ''' </summary>
    Private Function PtNumExists(ByVal PtNum As Integer) As Boolean
        Try
            Dim points As Autodesk.AECC.Interop.Land.AeccPoints = aeccpts
            Dim pt As Autodesk.AECC.Interop.Land.AeccPoint
            pt = points.Find(PtNum)
            If pt Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads one entry from the INI file given by path.
    ''' </summary>
    Private Function ReadSetting(section As String, entry As String, filename As String, defaultval As String) As String
        'This handles the reading of our new settings file (menusettings.ini)

        Dim ini As New Org.Mentalis.Files.IniReader(filename)
        Dim r As Object
        r = ini.ReadString(section, entry)
        ' In Visual Basic an empty string compares equal to Nothing, so a missing or blank entry
        ' both return defaultval.
        If r = Nothing Then
            Return defaultval
        Else
            Return r
        End If

    End Function

    Private Sub LoadSettings()
        ' Resolves menusettings.ini along the host's search path. Failure leaves an empty path,
        ' and ReadSetting then falls back to its defaults.
        Dim d As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()

        'Figures out where our menusettings is
        Dim menuSettingsFile As String
        Try

            menuSettingsFile = HostApplicationServices.Current.FindFile("menusettings.ini", d, FindFileHint.Default)

        Catch ex As System.Exception
            menuSettingsFile = ""
        End Try

        ' The starting number comes from the point command settings, while the pick loop reads and
        ' sets the creation settings' next number.
        txtPointNumber.Text = Doc.Settings.PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.ToString
        txtDescriptionPrefix.Text = ReadSetting("Lot Stake Out", "Description Prefix", menuSettingsFile, "F")

        txtDescriptionSuffix.Text = ReadSetting("Lot Stake Out", "Description Suffix", menuSettingsFile, "LOT/LOT")
        txtNamePrefix.Text = ReadSetting("Lot Stake Out", "Name Prefix", menuSettingsFile, "LOTPTS_")
        txtElevationAdjustment.Text = ReadSetting("Lot Stake Out", "Elevation Adjustment", menuSettingsFile, "-1.00")

        ' The flags record whether the saved style names were found among the drawing's styles.
        Dim pointStyle As String, labelStyle As String, flgPointStyle As Boolean = False, flgLabelStyle As Boolean = False
        'Load the pointstyle which was last used, or the first pointstyle if there's no match
        pointStyle = ReadSetting("Lot Stake Out", "Point Style", menuSettingsFile, "")
        labelStyle = ReadSetting("Lot Stake Out", "Label Style", menuSettingsFile, "")

        'first pointstyle
        For Each ps As Autodesk.AECC.Interop.Land.AeccPointStyle In Doc.PointStyles
            cboPointStyle.Items.Add(ps.Name)
            If pointStyle = ps.Name Then
                cboPointStyle.Text = pointStyle
                flgPointStyle = True
            End If
        Next
        If flgPointStyle = False AndAlso Doc.PointStyles.Count > 0 Then cboPointStyle.SelectedIndex = 0

        'now pointlabelstyle
        For Each ls As Autodesk.AECC.Interop.Land.AeccLabelStyle In Doc.PointLabelStyles
            cboPointLabelStyle.Items.Add(ls.Name)
            If labelStyle = ls.Name Then
                cboPointLabelStyle.Text = labelStyle
                flgLabelStyle = True
            End If
        Next
        If flgLabelStyle = False AndAlso Doc.PointLabelStyles.Count > 0 Then cboPointLabelStyle.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Refills the surface list from the document and selects the first surface, so lstSurfs.Text
    ''' is blank only when the drawing has none.
    ''' </summary>
    Public Sub LoadSurfaces()
        lstSurfs.Items.Clear()
        For Each item As Autodesk.AECC.Interop.Land.AeccSurface In Doc.Surfaces
            lstSurfs.Items.Add(item.Name)
        Next
        If lstSurfs.Items.Count > 0 Then
            lstSurfs.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmLotStakeout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Doc must be set before LoadSettings and LoadSurfaces, which both read from it.
        Doc = CType(ceApp.AeccCOMApp.ActiveDocument, ad.UiLand.AeccDocument)
        LoadSettings()
        LoadSurfaces()
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Hide()
    End Sub

    Private Sub optLotElev_Surface_CheckedChanged(sender As Object, e As EventArgs) Handles optLotElev_Surface.CheckedChanged
        ' The surface list is usable only while the surface option is chosen, since no other
        ' source reads it.
        lstSurfs.Enabled = optLotElev_Surface.Checked
    End Sub

    ''' <summary>
    ''' Returns the COM point for a picked entity, or Nothing for a cancel or a non-point pick.
    ''' Callers treat both cases as ending the session.
    ''' </summary>
    Private Function PickCogo(ByVal prompt As String) As ad.Land.AeccPoint
        Dim AeccCogoPoint As ad.Land.AeccPoint

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim opt As New PromptEntityOptions(vbCrLf & prompt)
        Dim res As PromptEntityResult = ed.GetEntity(opt)
        If res.Status = PromptStatus.OK Then ' did they fail to select an object?
            Dim ac_oid As ObjectId = res.ObjectId
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Ac_db As Database = doc.Database
            Dim Ac_tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Ac_db.TransactionManager
            Using myT As Transaction = Ac_tm.StartTransaction()
                Dim Nametag As Entity = Ac_tm.GetObject(ac_oid, OpenMode.ForRead, True)

                ' OldId converts the .NET ObjectId into the id the COM ObjectIdToObject call
                ' expects.
                Dim objCogo As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ac_oid.OldId)
                If TypeOf objCogo Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    AeccCogoPoint = objCogo
                    PickCogo = AeccCogoPoint
                Else
                    Return Nothing
                End If
            End Using

        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns True when an object was picked and an elevation obtained, filling pt with X, Y and
    ''' elevation and copying the elevation into e1. A failed pick or a cancelled elevation prompt
    ''' returns False.
    ''' </summary>
    Private Function PickHeight(ByVal prompt As String, ByRef pt() As Double, ByRef e1 As Double) As Boolean
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim opt As New PromptEntityOptions(vbCrLf & prompt)
        Dim res As PromptEntityResult = ed.GetEntity(opt)
        If res.Status = PromptStatus.OK Then ' did they fail to select an object?
            Dim ac_oid As ObjectId = res.ObjectId
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Ac_db As Database = doc.Database
            Dim Ac_tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Ac_db.TransactionManager
            Using myT As Transaction = Ac_tm.StartTransaction()
                Dim Nametag As Entity = Ac_tm.GetObject(ac_oid, OpenMode.ForRead, True)

                Dim objCogo As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ac_oid.OldId)
                ' A point supplies its own location and elevation.
                If TypeOf objCogo Is ad.Land.AeccPoint Then
                    Dim cogoPt As ad.Land.AeccPoint = DirectCast(objCogo, ad.Land.AeccPoint)
                    pt(0) = cogoPt.Location(0)
                    pt(1) = cogoPt.Location(1)
                    pt(2) = cogoPt.Elevation
                    e1 = pt(2)
                ElseIf TypeOf objCogo Is ac.Common.AcadLWPolyline Then
                    Dim plin As ac.Common.AcadLWPolyline = DirectCast(objCogo, ac.Common.AcadLWPolyline)
                    ' Polylines use the picked position rather than a vertex, together with the
                    ' polyline's single elevation value.
                    pt(0) = res.PickedPoint.X   'changed here to fix a bug in Under command when the polyline is at an angle
                    pt(1) = res.PickedPoint.Y
                    pt(2) = DirectCast(objCogo, ac.Common.AcadLWPolyline).Elevation
                    e1 = pt(2)
                ElseIf TypeOf objCogo Is ac.Common.AcadPolyline Then
                    Dim plin As ac.Common.AcadPolyline = DirectCast(objCogo, ac.Common.AcadPolyline)
                    'changes have been made here to fix a bug in Under command when the polyline is at an angle: localize point to poly
                    pt(0) = res.PickedPoint.X
                    pt(1) = res.PickedPoint.Y
                    pt(2) = plin.Elevation
                    e1 = pt(2)
                ElseIf TypeOf objCogo Is ac.Common.AcadText Then
                    Dim acText As ac.Common.AcadText = DirectCast(objCogo, ac.Common.AcadText)
                    pt(0) = acText.InsertionPoint(0)
                    pt(1) = acText.InsertionPoint(1)
                    ' Text gives its insertion point and, when its string is numeric, that number
                    ' as elevation, e.g. 102.35. Non-numeric text gives 0.
                    If IsNumeric(acText.TextString) Then
                        pt(2) = CDbl(acText.TextString)
                        e1 = pt(2)
                    Else
                        pt(2) = 0.0
                        e1 = 0.0
                    End If
                ElseIf TypeOf objCogo Is ac.Common.AcadMText Then
                    Dim acText As ac.Common.AcadMText = DirectCast(objCogo, ac.Common.AcadMText)
                    pt(0) = acText.InsertionPoint(0)
                    pt(1) = acText.InsertionPoint(1)
                    If IsNumeric(acText.TextString) Then
                        pt(2) = CDbl(acText.TextString)
                        e1 = pt(2)
                    Else
                        pt(2) = 0.0
                        e1 = 0.0
                    End If
                Else
                    'user has specified a point for elevation, not a drawing object
                    pt(0) = res.PickedPoint.X
                    pt(1) = res.PickedPoint.Y
                    Dim elevRes As PromptDoubleResult = ed.GetDouble("Enter elevation to be used: ")
                    If elevRes.Status <> PromptStatus.OK Then Return False
                    pt(2) = elevRes.Value
                    e1 = pt(2)
                End If
                ' Commit runs only on the success path. The early Return False leaves the
                ' transaction to be disposed by Using.
                myT.Commit()
                Return True
            End Using

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Prompts with spaces allowed and returns the reply upper-cased. Cancel returns an empty
    ''' string, which callers treat as accepting the default.
    ''' </summary>
    Private Function MyGetString(ByVal prompt As String) As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim opt As New PromptStringOptions(vbCrLf & prompt)
        opt.AllowSpaces = True
        Dim res As PromptResult = ed.GetString(opt)
        If res.Status = PromptStatus.OK Then
            Return UCase(res.StringResult)
        Else
            'user cancelled
            Return ""
        End If
    End Function

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        ' The help file is located on the host search path, and the help page is opened through
        ' WinForms Help. Any lookup failure makes the button do nothing.
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            'Finds the location of teh written settings for our menu.
            'The settings file will always be in the same place as the CHM file
            Dim res As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, res, "set-lot-stakeout.htm")
        Catch ex As System.Exception

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the six Lot Stake Out keys that LoadSettings reads, so saved values become the
    ''' defaults the next time the form loads.
    ''' </summary>
    Private Sub cmdSaveSettings_Click(sender As Object, e As EventArgs) Handles cmdSaveSettings.Click

        Dim d As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()

        'Figures out where our menusettings is
        Dim menuSettingsFile As String
        Try
            menuSettingsFile = HostApplicationServices.Current.FindFile("menusettings.ini", d, FindFileHint.Default)
        Catch ex As System.Exception
            menuSettingsFile = ""
        End Try

        Dim ini As New Org.Mentalis.Files.IniReader(menuSettingsFile)

        ini.Write("Lot Stake Out", "Description Prefix", txtDescriptionPrefix.Text)
        ini.Write("Lot Stake Out", "Description Suffix", txtDescriptionSuffix.Text)
        ini.Write("Lot Stake Out", "Name Prefix", txtNamePrefix.Text)
        ini.Write("Lot Stake Out", "Elevation Adjustment", txtElevationAdjustment.Text)

        ini.Write("Lot Stake Out", "Point Style", cboPointStyle.Text)
        ini.Write("Lot Stake Out", "Label Style", cboPointLabelStyle.Text)

    End Sub

End Class
