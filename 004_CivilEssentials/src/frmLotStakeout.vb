' Lets the user stake out lot points in a loop. Each pass picks a location and takes an elevation
' from a design point, a surface, a picked object or nothing, then adds an adjustment, asks for a
' description, and either adds a new COGO point or updates a picked existing one. The Load handler
' sets Doc, fills the text boxes and style lists from menusettings.ini and lists the surfaces.
' cmdPickLotPts_Click then hides the form and drives the command-line prompts through PickCogo,
' PickHeight and MyGetString. cmdSaveSettings_Click writes the same INI keys that LoadSettings
' reads, and Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop
Public Class frmLotStakeout
    ''' <summary>
    ''' Set in the Load handler from the active document; every method reads points, surfaces,
    ''' styles and settings through it, so it must be assigned before any of them runs.
    ''' </summary>
    Public Doc As UiLand.AeccDocument
    ''' <summary>
    ''' Shared between the click handler and PtNumExists; it is assigned at the start of each click,
    ''' so PtNumExists must not be called before that.
    ''' </summary>
    Private aeccpts As Land.AeccPoints

    ''' <summary>
    ''' Repeats one point per pass until a pick or prompt is cancelled, or until the Surface option
    ''' has no surface name. A cancel leaves through Exit Sub with the form still hidden. After each
    ''' completed pass the number is advanced and the text boxes are rewritten, so the next pass
    ''' offers the last answers as defaults.
    ''' </summary>
    Private Sub cmdPickLotPts_Click(sender As Object, e As EventArgs) Handles cmdPickLotPts.Click
        Dim basept As Land.AeccPoint

        Dim curpt As Land.AeccPoint
        Dim newpt As Land.AeccPoint
        Dim ptnum As Long
        Dim curname As String
        Dim elev As Double
        Dim elevadj As Double
        Dim newelev As Double
        Dim DescriptionPrefix, DescriptionSuffix As String

        Dim answer As String
        Dim lastresponse As String
        Dim lastdialogsetting As String
        Dim quit As Boolean

        Dim ssetnm(0) As Integer
        Dim fvalue(0) As Object

        ' X, Y, Z for the new point; the pick branches force Z to 0, while PickHeight writes the
        ' elevation into index 2.
        Dim newlocation(2) As Double

        aeccpts = Doc.Points

        ssetnm(0) = 0
        fvalue(0) = "TEXT"

        ' Checked while the form is still visible so the user can correct the entry before the
        ' prompts start.
        If Not IsNumeric(txtPointNumber.Text) Then
            MsgBox("Point Number must be specified, and must be numeric")
            Exit Sub
        End If
        ptnum = CLng(txtPointNumber.Text)

        ' In create mode a number already in the drawing stops the command; in edit mode the
        ' picked point keeps its own number, so no check is made.
        If Me.chkEditLotPoint.Checked = False Then
            If PtNumExists(ptnum) Then
                MsgBox("Point Number Already Exists!", vbCritical, "Error")
                Exit Sub
            End If
        End If
        Me.Hide()

        DescriptionPrefix = txtDescriptionPrefix.Text
        DescriptionSuffix = txtDescriptionSuffix.Text

        curname = txtNamePrefix.Text
        elevadj = CDbl(txtElevationAdjustment.Text)

        ' Defaults offered at the prefix and suffix prompts; they are replaced at the end of each
        ' pass with that pass's answers.
        Dim pt_descripprefix_temp As String = DescriptionPrefix
        Dim pt_descripsuffix_temp As String = DescriptionSuffix
        Dim showdialog As String
        ' Remembers the last Y/N answer to the dialog prompt so it becomes the next default; the
        ' first pass defaults to Y.
        Dim lastdialogoption As String = "Y"
        showdialog = "Y"

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        quit = False
        While quit = False

            ' Reread each pass because the end of the previous pass writes the last answers back
            ' into these text boxes.
            DescriptionPrefix = txtDescriptionPrefix.Text
            DescriptionSuffix = txtDescriptionSuffix.Text

            ' In edit mode the location comes from the existing point, and the branches below skip
            ' their own location picks. PickHeight still fills newlocation, but only its elevation
            ' is used, because the existing point is updated in place.
            If Me.chkEditLotPoint.Checked = True Then
                basept = PickCogo(vbCrLf & "Pick the existing Lot Stakeout Point -> ")
                If basept Is Nothing Then
                    quit = True
                    Exit Sub
                Else
                End If
                newlocation(0) = basept.Easting
                newlocation(1) = basept.Northing
                newlocation(2) = 0
            End If
            ' A design point supplies both the location (in create mode) and the elevation.
            If optLotElev_AECCPoint.Checked = True Then
                curpt = PickCogo(vbCrLf & "Pick a Design Lot Grading Point -> ")
                If curpt Is Nothing Then
                    quit = True
                    Exit Sub
                Else
                End If
                If Me.chkEditLotPoint.Checked = False Then
                    newlocation(0) = curpt.Easting
                    newlocation(1) = curpt.Northing
                    newlocation(2) = 0
                End If
                elev = curpt.Elevation
            ElseIf optLotElev_Surface.Checked = True Then
                If Me.chkEditLotPoint.Checked = False Then
                    ' AllowNone lets Enter return a non-OK status, which ends the command just as
                    ' a cancel does.
                    Dim getsurfpt = New PromptPointOptions(vbCrLf & "Pick a Surface Point -> ")
                    getsurfpt.AllowNone = True
                    Dim surfptpoint As PromptPointResult = _
                    ed.GetPoint(getsurfpt)
                    If surfptpoint.Status <> PromptStatus.OK Then
                        quit = True
                        Exit Sub
                    End If
                    Dim pointarr As Point3d = surfptpoint.Value
                    newlocation(0) = pointarr.X
                    newlocation(1) = pointarr.Y
                    newlocation(2) = 0
                End If
                ' With no surface selected the loop is left and the form stays hidden; no point is
                ' made.
                If lstSurfs.Text = "" Then
                    MsgBox("Surface Name InValid!", vbCritical, "Error")
                    Exit While
                End If
                ' Samples the chosen surface at the picked XY; a result equal to -99999.99 is
                ' stored as 0 instead.
                elev = Doc.Surfaces.Item(lstSurfs.Text).FindElevationAtXY(newlocation(0), newlocation(1))
                If elev <> -99999.99 Then
                    elev = elev
                Else
                    elev = 0
                End If
            ElseIf optLotElev_None.Checked = True Then
                If Me.chkEditLotPoint.Checked = False Then
                    Dim getlotstakeoutpt = New PromptPointOptions(vbCrLf & "Pick a Stakeout Point -> ")

                    Dim lotstakeoutptpoint As PromptPointResult = _
                    ed.GetPoint(getlotstakeoutpt)
                    If lotstakeoutptpoint.Status <> PromptStatus.OK Then
                        quit = True
                        Exit Sub
                    End If
                    Dim pointarr As Point3d = lotstakeoutptpoint.Value
                    newlocation(0) = pointarr.X
                    newlocation(1) = pointarr.Y
                    newlocation(2) = 0
                End If
                ' With no elevation source the stored elevation is the adjustment alone, for
                ' example -1.00.
                elev = 0
            ElseIf optLotElev_PickOther.Checked = True Then
                ' PickHeight returns False when the pick or its elevation prompt is cancelled.
                If PickHeight("Pick Item to grab elevation from", newlocation, elev) = False Then
                    quit = True
                    Exit Sub
                End If
            End If

            ' Example: a grading point at 100.00 with an adjustment of -1.00 gives 99.00.
            newelev = elev + elevadj

            ' Only an elevation above -9999 leads to a point; otherwise the pass ends without
            ' prompting, creating anything or advancing the number.
            If quit = False And elev > -9999 Then
                ' MyGetString returns "" on Enter or cancel, so either keeps the previous prefix;
                ' typed answers come back uppercased.
                DescriptionPrefix = MyGetString(vbCrLf & "Description Prefix <Hit ENTER to Accept <" & pt_descripprefix_temp & "> : ")
                If DescriptionPrefix = "" Then
                    DescriptionPrefix = pt_descripprefix_temp
                End If
                ' Removes a COM selection set named TEXT if one exists; any error from this,
                ' including a missing set, is ignored.
                Try
                    Doc.SelectionSets.Item("TEXT").Delete()
                Catch
                End Try
                ed.WriteMessage(vbCrLf & "Select Description Suffix Text <or hit ENTER to Type> ->")

                ' Group code 0 filters by entity type, so only single-line TEXT can be picked
                ' here; MText is excluded.
                Dim tvs() As TypedValue = {New TypedValue(0, "TEXT")}
                Dim sf As SelectionFilter = New SelectionFilter(tvs)
                Dim pso As PromptSelectionOptions = New PromptSelectionOptions()
                pso.MessageForAdding = "Please Select:"
                pso.AllowDuplicates = True

                ' Pressing Enter without selecting gives a non-OK status and falls through to the
                ' typed suffix prompt.
                Dim psr As PromptSelectionResult = ed.GetSelection(pso, sf)

                If psr.Status = PromptStatus.OK Then
                    Dim tm As TransactionManager
                    tm = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
                    Dim tmids As ObjectId() = psr.Value.GetObjectIds()

                    Dim myT As Transaction = tm.StartTransaction()
                    Try
                        DescriptionSuffix = ""
                        Dim tmid As ObjectId
                        ' Several selected texts are joined with "/" in selection order; for
                        ' example, "LOT" and "12" give "LOT/12". Selected text is not uppercased,
                        ' unlike typed answers.
                        For Each tmid In tmids
                            Dim ent As DBText
                            ent = tm.GetObject(tmid, OpenMode.ForRead)
                            If DescriptionSuffix = "" Then
                                DescriptionSuffix = ent.TextString
                            Else
                                DescriptionSuffix = DescriptionSuffix & "/" & ent.TextString
                            End If
                        Next
                        myT.Commit()
                    Catch ex As Exception
                    Finally
                        myT.Dispose()
                    End Try
                Else
                    DescriptionSuffix = MyGetString(vbCrLf & "Description Suffix <Hit ENTER to Accept <" & pt_descripsuffix_temp & "> : ")
                    If DescriptionSuffix = "" Then
                        DescriptionSuffix = pt_descripsuffix_temp
                    End If
                End If

                ' Example: prefix "F" and suffix "LOT/LOT" give "FLOT/LOT"; if both are empty, the
                ' description becomes ".".
                answer = DescriptionPrefix & DescriptionSuffix
                If answer = "" Then
                    answer = "."
                End If


                If Me.chkEditLotPoint.Checked = True Then

                    ' The existing point keeps its number; the name is the prefix, "_" and that
                    ' number, so "LOTPTS_" and 57 give "LOTPTS__57". The styles are applied after
                    ' Update.
                    basept.Elevation = newelev
                    basept.Name = curname & "_" & basept.Number
                    basept.RawDescription = answer
                    basept.Update()
                    basept.LabelStyle = cboPointLabelStyle.Text
                    basept.Style = cboPointStyle.Text
                Else
                    ' Checked again because earlier passes or other commands may have taken the
                    ' number; the replacement is the document's current next point number.
                    If PtNumExists(ptnum) Then
                        MsgBox("This Point Number Exists, replacing with next Available Point Number in Database", vbCritical, "Error")
                        ptnum = Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value
                    End If
                    ' NextPointNumber is written immediately before Add, tying the added point's
                    ' number to ptnum.
                    Doc.Settings.PointSettings.CreationSettings.NextPointNumber.Value = ptnum

                    newpt = aeccpts.Add(newlocation)

                    newpt.Elevation = newelev
                    ' Uses ptnum rather than reading a number back from the new point.
                    newpt.Name = curname & "_" & ptnum
                    newpt.RawDescription = answer
                    newpt.Update()
                    newpt.LabelStyle = cboPointLabelStyle.Text
                    newpt.Style = cboPointStyle.Text
                End If

                lastdialogsetting = lastdialogoption
                ' The default shown is the previous answer, starting with Y.
                showdialog = MyGetString(vbCrLf & "Show Dialogue Box Entry Screen <" & lastdialogsetting & "> : ")
                If showdialog = "" Then
                    showdialog = lastdialogsetting
                Else
                End If
                ' Only Y opens the edit dialog; any other answer skips it and becomes the next
                ' default.
                If UCase(showdialog) = "Y" Then

                    ' A new modal dialog is created for each pass and blocks the loop until it is
                    ' closed.
                    Dim mydialog As New frmLotStakeoutPtEdit

                    If Me.chkEditLotPoint.Checked = True Then
                        mydialog.point = basept
                    Else
                        mydialog.point = newpt
                    End If

                    mydialog.ShowDialog()

                End If


                ' Advances after every completed pass, including edit mode, so the text box always
                ' shows the next number to try.
                txtPointNumber.Text = ptnum + 1
                txtDescriptionPrefix.Text = DescriptionPrefix
                txtDescriptionSuffix.Text = DescriptionSuffix

                ptnum = ptnum + 1
                pt_descripprefix_temp = txtDescriptionPrefix.Text
                pt_descripsuffix_temp = txtDescriptionSuffix.Text
                lastdialogoption = UCase(showdialog)

            End If
        End While
        ' Reached only through Exit While; every other exit leaves through Exit Sub above.
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Returns False both when Find returns Nothing and when it throws, so a lookup error counts as
    ''' a free number.
    ''' </summary>
    Private Function PtNumExists(ByVal PtNum As Integer) As Boolean
        Try
            If aeccpts.Find(PtNum) Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns defaultval when the INI has no value for the entry.
    ''' </summary>
    Private Function ReadSetting(ByVal section As String, ByVal entry As String, ByVal filename As String, ByVal defaultval As String) As String
        Dim ini As New Org.Mentalis.Files.IniReader(filename)
        Dim raw As Object
        raw = ini.ReadString(section, entry)
        If raw = Nothing Then
            Return defaultval
        Else
            Return raw
        End If
    End Function

    ''' <summary>
    ''' Fills the form from menusettings.ini found on the support path, falling back to the built-in
    ''' defaults when the file or an entry is absent. The point number shown comes from the
    ''' document's point settings, not from the file.
    ''' </summary>
    Private Sub LoadSettings()
        Dim lastPtLabelStyle, lastPtStyle As String
        Dim gotpool, gotlabledblout As Boolean
        Dim curDb As Database = ceDatabase.GetCurDwg
        Dim filename As String
        Try
            filename = HostApplicationServices.Current.FindFile("menusettings.ini", curDb, FindFileHint.Default)
        Catch ex As Exception
            filename = ""
        End Try
        Me.txtPointNumber.Text = Doc.Settings.PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value.ToString

        txtDescriptionPrefix.Text = ReadSetting("Lot Stake Out", "Description Prefix", filename, "F")
        txtDescriptionSuffix.Text = ReadSetting("Lot Stake Out", "Description Suffix", filename, "LOT/LOT")
        txtNamePrefix.Text = ReadSetting("Lot Stake Out", "Name Prefix", filename, "LOTPTS_")
        txtElevationAdjustment.Text = ReadSetting("Lot Stake Out", "Elevation Adjustment", filename, "-1.00")

        lastPtStyle = ReadSetting("Lot Stake Out", "Point Style", filename, "")
        lastPtLabelStyle = ReadSetting("Lot Stake Out", "Label Style", filename, "")


        ' The saved style is selected if a style with that name still exists (case-insensitively);
        ' otherwise the first style is selected, and nothing is selected if there are no styles.
        For Each mystyle As Land.AeccPointStyle In Doc.PointStyles
            Me.cboPointStyle.Items.Add(mystyle.Name)
            If lastPtStyle = mystyle.Name Then
                Me.cboPointStyle.Text = lastPtStyle
                gotpool = True
            End If
        Next
        If gotpool = False Then
            If Doc.PointStyles.Count > 0 Then
                Me.cboPointStyle.SelectedIndex = 0
            End If
        End If

        ' Same rule as the point styles: the saved label style is selected if present, otherwise
        ' the first one.
        For Each mystyle As Land.AeccLabelStyle In Doc.PointLabelStyles
            Me.cboPointLabelStyle.Items.Add(mystyle.Name)
            If lastPtLabelStyle = mystyle.Name Then
                Me.cboPointLabelStyle.Text = lastPtLabelStyle
                gotlabledblout = True
            End If
        Next
        If gotlabledblout = False Then
            If Doc.PointLabelStyles.Count > 0 Then
                Me.cboPointLabelStyle.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list on each call, and selects the first surface so the Surface option has a
    ''' name to use.
    ''' </summary>
    Sub LoadSurfaces()
        lstSurfs.Items.Clear()

        Dim tempsurf As Land.AeccSurface
        For Each tempsurf In Doc.Surfaces
            Me.lstSurfs.Items.Add(tempsurf.Name)
        Next
        If lstSurfs.Items.Count > 0 Then
            Me.lstSurfs.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Doc must be set first, since LoadSettings and LoadSurfaces both read it.
    ''' </summary>
    Private Sub frmLotStakeout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Me.LoadSettings()
        LoadSurfaces()
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form instance and its entries survive to the next showing.
    ''' </summary>
    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' The surface list only matters for the Surface option, so it is enabled only while that
    ''' option is checked.
    ''' </summary>
    Private Sub optLotElev_Surface_CheckedChanged(sender As Object, e As EventArgs) Handles optLotElev_Surface.CheckedChanged
        lstSurfs.Enabled = optLotElev_Surface.Checked
    End Sub
    ''' <summary>
    ''' Returns the COGO point behind the picked entity, or Nothing for a cancelled pick or any
    ''' other kind of entity. The ObjectId's OldId is converted to the COM object to test its type.
    ''' </summary>
    Private Function PickCogo(ByVal prompt As String) As Land.AeccPoint
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As PromptEntityOptions
        peo = New PromptEntityOptions(vbCrLf & prompt)

        Dim per As PromptEntityResult
        per = ed.GetEntity(peo)
        Dim myobject As Object

        If per.Status <> PromptStatus.OK Then Return Nothing
        Dim objectId As ObjectId
        objectId = per.ObjectId
        Dim tm As TransactionManager
        Dim mypt As Land.AeccPoint
        tm = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
        Using tr As Transaction = tm.StartTransaction()
            Dim ent As Entity
            ent = tm.GetObject(objectId, OpenMode.ForRead, True)
            myobject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectId.OldId)
            If TypeOf myobject Is Land.AeccPoint Then
                mypt = myobject
            Else
                Return Nothing
            End If
        End Using
        Return mypt
    End Function

    ''' <summary>
    ''' Fills pt with X, Y and height, and e1 with the height, based on the picked object's type.
    ''' Returns False for a cancelled pick or a cancelled elevation prompt.
    ''' </summary>
    Private Function PickHeight(ByVal prompt As String, ByRef pt() As Double, ByRef e1 As Double) As Boolean
        ' A COGO point gives its location and elevation, and a lightweight or old-style polyline
        ' gives the picked XY with its Elevation. Text or MText gives its insertion point and its
        ' content if numeric, else 0, so "123.45" becomes 123.45. Any other entity prompts for an
        ' elevation at the picked XY.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim peo As PromptEntityOptions
        peo = New PromptEntityOptions(vbCrLf & prompt)

        Dim per As PromptEntityResult
        per = ed.GetEntity(peo)
        Dim myobject As Object

        If per.Status <> PromptStatus.OK Then Return False
        Dim objectId As ObjectId
        objectId = per.ObjectId

        Dim tm As TransactionManager

        tm = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager

        Using myT As Transaction = tm.StartTransaction()
            Dim ent As Entity
            ent = tm.GetObject(objectId, OpenMode.ForRead, True)
            myobject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectId.OldId)
            If TypeOf myobject Is Land.AeccPoint Then
                Dim mypt As Land.AeccPoint
                mypt = myobject
                pt(0) = mypt.Location(0)
                pt(1) = mypt.Location(1)
                pt(2) = mypt.Elevation
                e1 = pt(2)
            ElseIf TypeOf myobject Is Interop.Common.AcadLWPolyline Then
                Dim mypolyline As Interop.Common.AcadLWPolyline
                mypolyline = myobject
                pt(0) = per.PickedPoint.X
                pt(1) = per.PickedPoint.Y
                pt(2) = mypolyline.Elevation
                e1 = mypolyline.Elevation
            ElseIf TypeOf myobject Is Interop.Common.AcadPolyline Then
                Dim mypolyline As Interop.Common.AcadPolyline
                mypolyline = myobject
                pt(0) = per.PickedPoint.X
                pt(1) = per.PickedPoint.Y
                pt(2) = mypolyline.Elevation
                e1 = mypolyline.Elevation
            ElseIf TypeOf myobject Is Interop.Common.AcadText Then
                Dim mytext As Interop.Common.AcadText
                mytext = myobject
                pt(0) = mytext.InsertionPoint(0)
                pt(1) = mytext.InsertionPoint(1)
                If IsNumeric(mytext.TextString) Then
                    pt(2) = CDbl(mytext.TextString)
                    e1 = pt(2)
                Else
                    pt(2) = 0
                    e1 = 0
                End If
            ElseIf TypeOf myobject Is Interop.Common.AcadMText Then
                Dim mytext As Interop.Common.AcadMText
                mytext = myobject
                pt(0) = mytext.InsertionPoint(0)
                pt(1) = mytext.InsertionPoint(1)
                If IsNumeric(mytext.TextString) Then
                    pt(2) = CDbl(mytext.TextString)
                    e1 = pt(2)
                Else
                    pt(2) = 0
                    e1 = 0
                End If
            Else
                pt(0) = per.PickedPoint.X
                pt(1) = per.PickedPoint.Y
                Dim elevRes As PromptDoubleResult = ed.GetDouble("Enter elevation to be used: ")
                If elevRes.Status <> PromptStatus.OK Then Return False
                pt(2) = UCase(elevRes.Value.ToString)
                e1 = pt(2)
            End If
            myT.Commit()
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Returns "" for both Enter and cancel, which callers treat as "keep the default"; other
    ''' answers are uppercased, so "lot" returns "LOT". AllowSpaces lets descriptions contain
    ''' spaces.
    ''' </summary>
    Private Function MyGetString(ByVal prompt As String) As String
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pso As New PromptStringOptions(vbCrLf & prompt)

        pso.AllowSpaces = True

        Dim pr As PromptResult = ed.GetString(pso)

        If pr.Status <> PromptStatus.OK Then Return ""

        Return UCase(pr.StringResult)
    End Function
    ''' <summary>
    ''' Any error, including a help file not found on the support path, is swallowed, so nothing is
    ''' shown.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim curDb As Database = ceDatabase.GetCurDwg
        Dim pathname As String
        Try
            pathname = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDb, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, pathname, "set-lot-stakeout.htm")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the six keys LoadSettings reads. Styles are stored by name and are restored only if a
    ''' style with that name exists when the form loads again.
    ''' </summary>
    Private Sub cmdSaveSettings_Click(sender As Object, e As EventArgs) Handles cmdSaveSettings.Click
        Dim curDb As Database = ceDatabase.GetCurDwg
        Dim filename As String
        Try
            filename = HostApplicationServices.Current.FindFile("menusettings.ini", curDb, FindFileHint.Default)
        Catch ex As Exception
            filename = ""
        End Try

        Dim ini As New Org.Mentalis.Files.IniReader(filename)

        ini.Write("Lot Stake Out", "Description Prefix", txtDescriptionPrefix.Text)
        ini.Write("Lot Stake Out", "Description Suffix", txtDescriptionSuffix.Text)
        ini.Write("Lot Stake Out", "Name Prefix", txtNamePrefix.Text)
        ini.Write("Lot Stake Out", "Elevation Adjustment", txtElevationAdjustment.Text)
        ini.Write("Lot Stake Out", "Point Style", cboPointStyle.Text)
        ini.Write("Lot Stake Out", "Label Style", cboPointLabelStyle.Text)
    End Sub
End Class
