' Exercises the plug-in's forms, LISP functions and extension methods against a drawing described
' as text, which Start writes to a temporary file and opens in a HostStart.Host. Start appends an
' optional fragment (CorridorDrawing, LabelDrawing or inline objects) to the base Drawing, so
' handles such as #110 or #130 in the fragments resolve to objects defined in Drawing. Most tests
' follow the same order: start the host, queue answers for prompts and dialogs with
' StandIn.CommandLine.SetInput, act through form controls, CallLisp or commands, check the
' database through Db and Named, then stop the host. The host field is shared and overwritten by
' each test that starts one.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports Xunit

''' <summary>
''' Alignments, profiles, corridors and labels: the plug-in's forms and classes run on a hand-made drawing of two
''' alignments with profiles, a profile view, a corridor and labels, loaded by the start program's host.
''' </summary>
Public Class AlignmentTests

    ''' <summary>Main: a 100 m line east, then a 90 degree arc left (radius 50); Branch: a line north from 10 m past Main's end.</summary>
    Friend Const Drawing As String =
"LayerTableRecord 100
  Name = Roads
AlignmentStyle 101
  Name = Standard
AlignmentLabelSetStyle 102
  Name = Standard
ProfileStyle 103
  Name = Design
ProfileViewStyle 104
  Name = Standard
FeatureLineStyle 105
  Name = Standard
Alignment 110
  Name = Main
  StyleId = #101
  Layer = Roads
AlignmentLine
  Start = 0,0
  End = 100,0
AlignmentArc
  Start = 100,0
  End = 150,50
  Center = 100,50
Alignment 120
  Name = Branch
  StyleId = #101
  Layer = Roads
AlignmentLine
  Start = 150,60
  End = 150,160
Profile 130
  Name = Main FG
  AlignmentId = #110
  StyleId = #103
ProfilePVI
  Station = 0
  Elevation = 100
ProfilePVI
  Station = 80
  Elevation = 104
  CurveType = aeccParabola
  CurveLength = 40
ProfilePVI
  Station = 178
  Elevation = 101
Profile 131
  Name = Branch FG
  AlignmentId = #120
  StyleId = #103
ProfilePVI
  Station = 0
  Elevation = 101
ProfilePVI
  Station = 100
  Elevation = 103
ProfileView 140
  Name = Main PV
  AlignmentId = #110
  StyleId = #104
  Location = 0,-200,0
  StationStart = 0
  StationEnd = 178.54
  ElevationMin = 95
  ElevationMax = 110
  VerticalScale = 10
"

    ''' <summary>A corridor along Main and its FG profile: a 7 m road (codes CL, ETW) applied at stations 0, 50 and 100.</summary>
    Friend Const CorridorDrawing As String =
"Corridor 150
  Name = Road
  Layer = Roads
Baseline 151
  AlignmentId = #110
  ProfileId = #130
BaselineRegion
  Name = Region 1
  StartStation = 0
  EndStation = 100
AppliedAssembly
  Station = 0
  Points = ETW:-3.5,99.93; CL:0,100; ETW:3.5,99.93
  Links = TOP:0,1; TOP:1,2
AppliedAssembly
  Station = 50
  Points = ETW:-3.5,102.43; CL:0,102.5; ETW:3.5,102.43
  Links = TOP:0,1; TOP:1,2
AppliedAssembly
  Station = 100
  Points = ETW:-3.5,103.43; CL:0,103.5; ETW:3.5,103.43
  Links = TOP:0,1; TOP:1,2
SuperelevationCriticalStation 160
  OwnerId = #110
  Station = 100
  StationType = BeginFullSuper
  TransitionDescription = Full super
  Slopes = LeftOutLane=0.04; LeftInLane=0.04; RightInLane=-0.04; RightOutLane=-0.04
  SmoothingLengths = LeftOutLane=10
  GradeBreaks = LeftOutShoulder
"

    ''' <summary>Label styles (station offset with a profile reference, general line and curve), labels, a label group, a surface, a section view.</summary>
    Friend Const LabelDrawing As String =
"LabelStyle 200
  Name = Station Offset
  Kind = AlignmentStationOffset
LabelStyleTextComponent 201
  Name = Station
  Contents = STA <[Station Value(Uft|P2)]> OFF <[Offset Value(Uft|P2)]>
LabelStyleReferenceTextComponent 202
  Name = FG
  Contents = FG
  ReferenceTextObjectType = Profile
LabelStyle 203
  Name = Line Std
  Kind = GeneralLine
LabelStyleTextComponent 204
  Name = Bearing
  Contents = General Segment Start
LabelStyle 205
  Name = Curve Std
  Kind = GeneralCurve
Label 210
  StyleId = #200
  FeatureId = #110
  AnchorLocation = 40,2,0
  LabelLocation = 40,10,0
  ReferenceTargets = 202=#130
Polyline 220
  Layer = Roads
  Vertices = 0,100; 50,100; 100,150
  Bulges = 0; 0.41421356; 0
GeneralSegmentLabel 221
  StyleId = #203
  FeatureId = #220
  Ratio = 0.5
  AnchorLocation = 25,100,0
  LabelLocation = 25,105,0
GeneralSegmentLabel 222
  StyleId = #205
  FeatureId = #220
  Ratio = 1.5
  AnchorLocation = 85.36,114.64,0
  LabelLocation = 85,120,0
AlignmentVerticalGeometryPointLabelGroup 230
  FeatureId = #110
  LabelType = AlignmentVerticalGeometryPointLabelGroup
  StyleId = #200
  VerticalAlignment = #130
LabelGroupSubEntity
  AnchorLocation = 0,0,0
  ReferenceTargets = 202=#130
LabelGroupSubEntity
  AnchorLocation = 80,0,0
  ReferenceTargets = 202=#130
TinSurface 240
  Name = EG
  Vertices = 0,-50,95; 200,-50,96; 0,200,97; 200,200,98
SurfaceElevationLabel 241
  FeatureId = #240
  Location = 50,50,0
  LabelLocation = 50,50,0
StructureLabel 250
  LabelLocation = 10,10,0
SectionView 260
  ElevationMin = 90
  ElevationMax = 110
  OffsetLeft = 20
  OffsetRight = 20
  IsElevationRangeAutomatic = True
  IsOffsetRangeAutomatic = True
Site 270
  Name = Site 1
Polyline 280
  Vertices = 0,-100; 60,-100
  Bulges = 0; 0
"

    ''' <summary>
    ''' Set by each test that starts a drawing and read by Lisp; tests that build a dialog without a
    ''' drawing leave it untouched and never call Lisp.
    ''' </summary>
    Private host As HostStart.Host

    ''' <summary>
    ''' Evaluates the text in the host's LISP and prints the result back as LISP text, so assertions
    ''' compare strings such as "nil", "\"Success\"" or "(10.0 20.0)" instead of result buffers.
    ''' </summary>
    Private Function Lisp(text As String) As String
        Return HostStart.Lisp.Print(host.CallLisp(text))
    End Function

    ''' <summary>Starts the host on the drawing (with extra objects appended).</summary>
    Friend Shared Function Start(Optional extra As String = "") As HostStart.Host
        ' The GUID in "N" format (32 hex digits, no hyphens) gives every start its own file, so
        ' repeated starts never reuse an earlier drawing.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "alignments-" & Guid.NewGuid().ToString("N") & ".dwg")
        ' Drawing ends with a newline, so an appended fragment's first object begins on its own
        ' line and can refer to the base objects by handle.
        IO.File.WriteAllText(path, Drawing & extra)
        Dim h As New HostStart.Host
        ' The host is given the drawing and the plug-in assembly, found through frmJoinAlignments;
        ' if it fails to start, the test stops here rather than failing later on an empty
        ' database.
        Assert.True(h.Start(path, GetType(frmJoinAlignments).Assembly.Location))
        Return h
    End Function

    Friend Shared Function Db() As Database
        ' Read again on every call, so it always reflects the drawing of the host that is
        ' currently running.
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    Friend Shared Function Named(Of T As DBObject)(name As String) As T
        ' Name is read late-bound through CallByName so one helper serves alignments, profiles,
        ' sites and any other type with a Name property; erased objects are skipped, and Single
        ' throws unless exactly one live object of type T has that name.
        Return Db.AllObjects.OfType(Of T).Single(Function(o) Not o.IsErased AndAlso CallByName(o, "Name", CallType.Get) = name)
    End Function

    <Fact>
    Public Sub JoinAlignmentsMakesOneAlignmentWithBothProfiles()
        host = Start()
        Dim f As New frmJoinAlignments
        f.Show()
        ' The lists show the alignments in the order they appear in the drawing, so index 0 is
        ' Main and index 1 is Branch.
        Assert.Equal({"Main", "Branch"}, f.lstFirst.Items.Cast(Of String).ToArray())
        f.lstFirst.SelectedIndex = 0
        f.lstSecond.SelectedIndex = 1
        ' Choosing the new-alignment option makes the join create "Joined" rather than extend one
        ' of the chosen alignments.
        f.rbnew.Checked = True
        f.txtNewAlignName.Text = "Joined"
        f.cmdOk.PerformClick()
        Assert.Equal("OK", f.ReturnMethod)

        Dim joined = Named(Of Alignment)("Joined")
        ' Main's line and arc, the 10 m tangent across the gap, Branch's line
        Assert.Equal(100 + Math.PI * 25 + 10 + 100, joined.EndingStation, 6)
        Dim sta, off As Double
        ' The point (153,110) lies 50 m up Branch's line (60 to 110) and 3 m east of it; Branch
        ' runs north, so east is its right side and the offset is +3. Main is 100 + 25π ≈ 178.54
        ' long, so the expected station is 178.54 + 10 + 50 ≈ 238.54.
        joined.StationOffset(153, 110, sta, off)
        Assert.Equal(100 + Math.PI * 25 + 10 + 50, sta, 6)
        Assert.Equal(3, off, 6)
        ' the new finished ground profile: Main's PVIs, then Branch's moved to where Branch now starts
        Dim fg = Db.AllObjects.OfType(Of Profile).Single(Function(p) p.AlignmentId = joined.ObjectId)
        ' Three PVIs from Main FG plus two from Branch FG give five.
        Assert.Equal(5, fg.PVIs.Count)
        ' Branch FG rises 2 m over 100 m, so 50 m along it the elevation is 101 + 0.02 × 50 = 102,
        ' now read at joined station ≈ 238.54.
        Assert.Equal(102, fg.ElevationAt(100 + Math.PI * 25 + 10 + 50), 6)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub JoinAlignmentsMovesTheSecondProfileFromItsStartingStation()
        ' Spur: Branch's line, stationed from 1000, with Branch's profile
        host = Start("Alignment 170
  Name = Spur
  StyleId = #101
  Layer = Roads
  StartingStation = 1000
AlignmentLine
  Start = 150,60
  End = 150,160
Profile 171
  Name = Spur FG
  AlignmentId = #170
  StyleId = #103
ProfilePVI
  Station = 1000
  Elevation = 101
ProfilePVI
  Station = 1100
  Elevation = 103
")
        Dim f As New frmJoinAlignments
        f.Show()
        ' Items are selected by name here, so the check does not depend on where Spur lands in the
        ' lists.
        f.lstFirst.SelectedItem = "Main"
        f.lstSecond.SelectedItem = "Spur"
        f.rbnew.Checked = True
        f.txtNewAlignName.Text = "Joined"
        f.cmdOk.PerformClick()
        Dim joined = Named(Of Alignment)("Joined")
        Dim fg = Db.AllObjects.OfType(Of Profile).Single(Function(p) p.AlignmentId = joined.ObjectId)
        Assert.Equal(5, fg.PVIs.Count)
        ' Spur's PVIs at 1000 and 1100 must be shifted by about −811.46 to start at joined station
        ' ≈ 188.54; only that shift puts elevation 102 (Spur FG at 1050) at ≈ 238.54, as in the
        ' test above.
        Assert.Equal(102, fg.ElevationAt(100 + Math.PI * 25 + 10 + 50), 6)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub OffsetAlignmentMakesGradedFeatureLinesEachSide()
        host = Start()
        ' The queued line answers the alignment prompt with 110, Main's handle.
        StandIn.CommandLine.SetInput(New IO.StringReader("110" & vbLf))
        Dim f As New FrmMultipliAlignmentOffset2FeatureLines
        ' Init has to succeed before any option is set, and it leaves every layer list at layer
        ' "0".
        Assert.True(f.Init())
        Assert.Equal("0", f.LayerLeft1.SelectedItem)
        f.Show()
        f.chBoxLeft1.Checked = True
        f.OffsetLeft1.Value = 5
        f.GradeLeft1.Value = 2
        f.DeltaLeft1.Value = 0.5D
        f.LayerLeft1.SelectedItem = "Roads"
        f.chBoxRight1.Checked = True
        f.OffsetRight1.Value = 4
        f.btnOK.PerformClick()

        Dim lines = Db.AllObjects.OfType(Of FeatureLine).Where(Function(l) Not l.IsErased).ToList()
        Assert.Equal(2, lines.Count)
        ' left: 5 m off the line and arc (radius 45), lowered 2 % over its 5 m from the 0.5 delta
        Dim left = lines.Single(Function(l) l.Layer = "Roads")
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(0, 5, 0.4), left.StartPoint)
        ' Left of the eastbound line is the inside of the left-turning arc centred at (100,50), so
        ' the offset curve ends on radius 45 at x = 100 + 45 = 145, y = 50.
        Assert.Equal(145, left.EndPoint.X, 6)
        Assert.Equal(50, left.EndPoint.Y, 6)
        ' The right side was given no layer, no grade and no delta, so it stays on "0" at Z 0;
        ' outside the arc its radius is 54, ending at x = 154.
        Dim right = lines.Single(Function(l) l.Layer = "0")
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(0, -4, 0), right.StartPoint)
        Assert.Equal(154, right.EndPoint.X, 6)
        ' the helper polylines are gone
        Assert.Empty(Db.AllObjects.OfType(Of Polyline).Where(Function(p) Not p.IsErased))
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ProfileEditorChangesAPviFromTheGrid()
        host = Start()
        ' Answers the prompts with Main FG's handle 130 and the point 40,-150, which lies inside
        ' Main PV's frame (x 0 to 178.54, y from −200 at elevation 95 up to −200 + 15 × 10 = −50
        ' at 110).
        StandIn.CommandLine.SetInput(New IO.StringReader("130 40,-150" & vbLf))
        Dim f As New frmProfileEdit
        f.q_GridInit()
        Assert.Equal("Main FG", f.qGL_Profile.Name)
        f.Show()
        Dim g = f.ProfileDataGridView
        ' the 40 m parabola at 80: 5 % in, 3.061 % out, K 40 / 8.061
        Assert.Equal("5.000%", g.Rows(1).Cells("GRADE_IN").FormattedValue)
        Assert.Equal("Crest", g.Rows(1).Cells("PROFILE_CURVE_TYPE").FormattedValue)
        Assert.Equal("4.9620", g.Rows(1).Cells("K_VALUE").FormattedValue)
        ' Row 2 is the last PVI, at station 178, lowered from 101 to 102.
        g.Rows(2).Cells("PVI_ELEVATION").Value = 102D
        f.btn_UptadeProfile.PerformClick()
        Dim fg = Named(Of Profile)("Main FG")
        Assert.Equal(102, fg.ElevationAt(178), 6)
        ' The curve ends at 80 + 20 = 100; the new tangent falls 2 m over 98 m from 104, so at
        ' 129, 49 m past the PVI, it is 104 − 1 = 103.
        Assert.Equal(103, fg.ElevationAt(129), 6)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ProfileInsertByGradeRefusesAStationBeyondTheTwoStations()
        ' The station and elevation fields are set before Init, which reads them; the dialog needs
        ' no drawing.
        Dim f As New IntPtOf2Stations With {.qGL_StBegin = 100, .qGL_ElevBegin = 100, .qGL_StEnd = 200, .qGL_ElevEnd = 104}
        f.Init()
        ' 250 lies outside 100 to 200, so OK is disabled and the message explains why.
        f.numCtrlStInt.Value = 250
        Assert.False(f.btnOK.Enabled)
        Assert.Equal("Station should be between Start and End Stations", f.lblErrorMessage.Text)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ProfileEditorMovesAPviByAFractionalShift()
        host = Start()
        StandIn.CommandLine.SetInput(New IO.StringReader("130 40,-150" & vbLf))
        Dim f As New frmProfileEdit
        ' the editor's PVI lists are shared: start them empty, and empty them again on closing
        f.qF_Clean_qProfileChange()
        f.q_GridInit()
        f.Show()
        ' PVI numbers count from 1: number 2 is PVIs(1), at station 80, and the 0.4 shift moves it
        ' to 80.4.
        Assert.True(f.qF_MoveStations({2}, {0.4, 0}, False))
        Assert.Equal(80.4, Named(Of Profile)("Main FG").PVIs(1).Station, 6)
        ' Close rather than Dispose, so the closing handler empties the shared PVI lists again.
        f.Close()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ProfileEditorRefusesAStationNumberItLacksAndADeleteWithNothingSelected()
        host = Start()
        ' The two "@close ok" answers dismiss one message box each: the one about PVI number 9 and
        ' the one about deleting with no row selected.
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "130 40,-150", "@close ok", "@close ok", "")))
        Dim f As New frmProfileEdit
        f.qF_Clean_qProfileChange()
        f.q_GridInit()
        f.Show()
        ' the profile has three PVIs: number 9 stops the move with a message
        Assert.False(f.qF_MoveStations({2, 9}, {0.4, 0}, False))
        ' PVI 2 also stays at 80, so the missing number refuses the whole move before any PVI is
        ' changed.
        Assert.Equal(80, Named(Of Profile)("Main FG").PVIs(1).Station, 6)
        f.ProfileDataGridView.ClearSelection()
        f.btn_DeleteStation.PerformClick()
        Assert.Equal(3, Named(Of Profile)("Main FG").PVIs.Count)
        f.Close()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ProfileEditorAddsAnAsymmetricPviWithBothLengths()
        host = Start()
        ' Queued answers for the add dialog: insert at PVI number 3, asymmetric curve, lengths 20
        ' and 30, then OK.
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "130 40,-150", "@set numB_StationNumber 3", "@check rbtn_Asymmetric on",
                                                                     "@set numB_Length1 20", "@set numB_Length2 30", "@click btn_OK", "")))
        Dim f As New frmProfileEdit
        f.qF_Clean_qProfileChange()
        f.q_GridInit()
        f.Show()
        f.BTN_AddStation.PerformClick()
        ' midway between the PVIs at 80 and 178: 20 m of curve before it, 30 m after
        Dim pvi = Named(Of Profile)("Main FG").PVIs.Cast(Of ProfilePVI).Single(Function(p) p.Station = 129)
        Assert.Equal(20, pvi.Length1, 6)
        Assert.Equal(30, pvi.Length2, 6)
        f.Close()
        host.Stop()
    End Sub

    <Fact>
    Public Sub CorridorFeatureLinePointsByCode()
        host = Start(CorridorDrawing)
        ' the LISP arguments are the corridor's name and its baseline's profile name
        Assert.Equal("((""ETW"" ((0.0 0.0 3.5 99.93) (50.0 50.0 3.5 102.43) (100.0 100.0 3.5 103.43))) " &
                     "(""ETW"" ((0.0 0.0 -3.5 99.93) (50.0 50.0 -3.5 102.43) (100.0 100.0 -3.5 103.43))) " &
                     "(""CL"" ((0.0 0.0 0.0 100.0) (50.0 50.0 0.0 102.5) (100.0 100.0 0.0 103.5))))",
                     HostStart.Lisp.Print(ceCorridor.GetCorridorFeatureLinePoints("road", "Main FG")))
        ' The stations are those of the three applied assemblies, 0, 50 and 100.
        Assert.Equal("(0.0 50.0 100.0)", HostStart.Lisp.Print(ceCorridor.GetCorridorStations("Road", "Main FG")))
        Assert.Equal("((""ETW"" 50.0 3.5 102.43) (""ETW"" 50.0 -3.5 102.43) (""CL"" 50.0 0.0 102.5))", HostStart.Lisp.Print(ceCorridor.GetCorridorFeatureLinePointsByStation("Road", "Main FG", 50)))
        ' another profile name matches no baseline: an empty list
        Assert.Equal("()", HostStart.Lisp.Print(ceCorridor.GetCorridorStations("Road", "Branch FG")))
        host.Stop()
    End Sub

    <Fact>
    Public Sub CorridorReportListsCodesAndFeatureLines()
        host = Start(CorridorDrawing)
        Dim f As New frmCorridorReport
        f.Show()
        ' Each code is listed once, in the order it first appears in the applied assemblies.
        Assert.Equal({"ETW", "CL"}, f.lstFeatureLine.Items.Cast(Of String).ToArray())
        f.cmdOk.PerformClick()
        Assert.Contains("Baseline #0  Station 0 to 100", f.txtProgress.Text)
        Assert.Contains("There are 2collection(s) of feature lines", f.txtProgress.Text)
        Assert.Contains("Has 2 feature lines in this collection", f.txtProgress.Text)
        Assert.Contains("3 points on the feature line", f.txtProgress.Text)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub SelectCorridorFeatureLineGivesItsPoints()
        host = Start(CorridorDrawing)
        Dim f As New frmSelectCorridorFeatureLine
        ' The select mode is set before Show, so the list is built for multiple selection.
        f.SetSelectMode("MULTI")
        f.Show()
        Assert.Equal({"ETW", "CL"}, f.lstFeatureline.Items.Cast(Of String).ToArray())
        ' Index 1 is "CL", so only the centre line's points are returned, prefixed with the
        ' corridor name and code.
        f.lstFeatureline.SetSelected(1, True)
        f.cmdOk.PerformClick()
        Assert.Equal("OK", f.ExitCondition)
        Assert.Equal("((""Road"" ""CL"" ((0.0 0.0 0.0 100.0) (50.0 50.0 0.0 102.5) (100.0 100.0 0.0 103.5))))", HostStart.Lisp.Print(f.GetCorridorFeatureLinePoints()))
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub QuantityReportAddsTheDrawingsShortcutProjectToTheReport()
        ' The drawing's settings object carries the data shortcut project id that the report
        ' copies.
        host = Start("SettingsCommandData
  Values = AssociateShortcutProjectId=Highway 7_0c0a3e0e-5d4f-4a7e-9b1b-2f6d2c9e8a11
")
        Dim report = IO.Path.Combine(IO.Path.GetTempPath(), "QuantityReportTemp.xml")
        ' The command works on this fixed file name in the temp folder; the old Volume and
        ' UserName show what is kept and what is replaced.
        IO.File.WriteAllText(report, "<AeccEarthworkXML><Volume>12</Volume><CustomInfo><UserName>old</UserName></CustomInfo></AeccEarthworkXML>")
        ' the report opens in the browser stand-in (stubs/browser), which logs what it shows
        Dim stubs = IO.Path.GetDirectoryName(GetType(AlignmentTests).Assembly.Location)
        ' Climbs from the test assembly's folder through its parents until one holds
        ' stubs/browser.
        Do Until IO.Directory.Exists(IO.Path.Combine(stubs, "stubs", "browser")) : stubs = IO.Path.GetDirectoryName(stubs) : Loop
        Dim log = IO.Path.GetTempFileName()
        ' Putting that folder first on PATH makes the browser the command launches resolve there,
        ' and STANDIN_BROWSER_LOG names the file it writes to.
        Environment.SetEnvironmentVariable("PATH", IO.Path.Combine(stubs, "stubs", "browser") & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("STANDIN_BROWSER_LOG", log)
        QuantityReport.RunCommand()
        Dim x = XDocument.Load(report)
        Dim info = x.Root.Elements("CustomInfo").Single()
        Assert.Equal("Highway 7_0c0a3e0e-5d4f-4a7e-9b1b-2f6d2c9e8a11", info.Element("DataShortcutProjectId").Value)
        ' the project id less its last 37 characters (a separator and the id)
        Assert.Equal("Highway 7", info.Element("DataShortcutName").Value)
        ' UserName is replaced with the current user's name, while the Volume element at 463 keeps
        ' its value.
        Assert.Equal(Environment.UserName, info.Element("UserName").Value)
        Assert.Equal("12", x.Root.Element("Volume").Value)
        ' The browser runs as a separate process, so its log is polled for up to 50 × 100 ms = 5 s
        ' before being read.
        For i = 1 To 50
            If IO.File.ReadAllText(log).Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The log holds the path of the file that was opened, which must be the report itself.
        Assert.Equal(report, IO.File.ReadAllText(log).Trim())
        host.Stop()
    End Sub

    <Fact>
    Public Sub AlignmentFromPolylineFollowsItsLineAndArc()
        host = Start(LabelDrawing)
        ' Arguments: polyline #220, the new name, site, layer, alignment style and label set
        ' style; the result comes back as an ObjectId.
        Dim id = host.CallLisp("(NET_CreateAlignmentFromPolyline #220 ""Road P"" ""Site 1"" ""Roads"" ""Standard"" ""Standard"")")
        Dim al = CType(CType(id, ObjectId).GetObject(OpenMode.ForRead), Alignment)
        Assert.Equal(Named(Of Site)("Site 1").ObjectId, al.SiteId)
        ' 50 m line, then a quarter circle of radius 50
        Assert.Equal(50 + Math.PI * 25, al.EndingStation, 6)
        Dim x, y As Double
        ' The bulge 0.41421356 = tan(22.5°) makes a 90° arc from (50,100) to (100,150), centred at
        ' (50,150) with radius 50; its midpoint, at station 50 + 12.5π, is 45° round the arc.
        al.PointLocation(50 + Math.PI * 12.5, 0, x, y)
        Assert.Equal(50 + 50 * Math.Sin(Math.PI / 4), x, 6)
        Assert.Equal(150 - 50 * Math.Cos(Math.PI / 4), y, 6)
        ' an unknown style makes no alignment
        Assert.Equal("nil", Lisp("(NET_CreateAlignmentFromPolyline #220 ""Road Q"" """" ""Roads"" ""Nope"" ""Standard"")"))
        ' Main, Branch and "Road P" only: the call with the unknown style created nothing.
        Assert.Equal(3, Db.AllObjects.OfType(Of Alignment).Count(Function(a) Not a.IsErased))
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelTextIsReadOverriddenAndItsProfileElevationFound()
        host = Start(LabelDrawing)
        ' One list per text component: name, contents, displayed text and two nil fields; the
        ' anchor (40,2) on Main gives station 40, and 2 m to the left reads as offset −2.
        Assert.Equal("((""Station"" ""STA <[Station Value(Uft|P2)]> OFF <[Offset Value(Uft|P2)]>"" ""STA 0+40.00 OFF -2.00"" nil nil) (""FG"" ""FG"" ""FG"" nil nil))", Lisp("(NET_Get_Label_Info #210)"))
        Assert.Equal("""Success""", Lisp("(NET_Set_Label_Info #210 ""Station"" ""Begin here"")"))
        Assert.Equal("""Component Not Found""", Lisp("(NET_Set_Label_Info #210 ""Nope"" ""x"")"))
        ' After the override the component's third field shows the new text, the fourth is T and
        ' the fifth repeats the override.
        Assert.Contains("(""Station"" ""STA <[Station Value(Uft|P2)]> OFF <[Offset Value(Uft|P2)]>"" ""Begin here"" T ""Begin here"")", Lisp("(NET_Get_Label_Info #210)"))
        ' dragged 5 m on: the FG profile under the label at station 45
        Assert.Equal("""Success""", Lisp("(NET_SeldadorDragLabel #210 (0.0 0.0 0.0) (5.0 -3.0 0.0))"))
        ' At station 45 Main FG is still on its first tangent (the curve starts at 60), so 100 +
        ' 0.05 × 45 = 102.25.
        Assert.Equal("(""Main FG"" 102.25)", Lisp("(NET_GetLabelProfElev #210)"))
        ' The label's feature is returned as its handle text, 110, which is Main.
        Assert.Equal("110", Lisp("(NET_Get_Label_Object #210)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelsAreRotatedAndLocated()
        host = Start(LabelDrawing)
        Lisp("(NET_SeldadorRotateLabel #210 0.5)")
        Assert.Equal("""done""", Lisp("(NET_rotateDotNet #240 #241 0.25)"))
        Assert.Equal("""done""", Lisp("(NET_rotateDotNetStructure #250 1.0)"))
        ' The handle texts are read as hexadecimal, so "210" is &H210, the same object as #210.
        Assert.Equal({0.5, 0.25, 1.0}, {"210", "241", "250"}.Select(Function(h) CType(Db.GetObjectId(False, New Handle(Convert.ToInt64(h, 16)), 0).GetObject(OpenMode.ForRead), Label).RotationAngle))
        ' a general segment label gives where its segment starts, and whether it is a line or a curve
        Assert.Equal("((25.0 100.0 0.0) ""StartPoint"" (0.0 100.0 0.0))", Lisp("(NET_SeldadorLabelLocation #221)"))
        Assert.Equal("""Line""", Lisp("(ce_GetLineOrCurveLabelProperties #221)"))
        ' Ratio 1.5 places label 222 halfway along the second segment, the arc, at about
        ' (85.36,114.64).
        Assert.Equal("""Curve""", Lisp("(ce_GetLineOrCurveLabelProperties #222)"))
        ' Label 210 is an alignment station offset label, not a general segment label, so an error
        ' string comes back.
        Assert.StartsWith("""Error: ", Lisp("(ce_GetLineOrCurveLabelProperties #210)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelIsRotatedByAWholeNumberFromLisp()
        host = Start(LabelDrawing)
        ' The whole number 1 arrives from LISP as an integer and is still applied as the angle
        ' 1.0.
        Lisp("(NET_SeldadorRotateLabel #210 1)")
        Assert.Equal(1.0, CType(Db.GetObjectId(False, New Handle(&H210), 0).GetObject(OpenMode.ForRead), Label).RotationAngle)
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelOnAStraightSegmentWhoseMidpointRoundsIsALine()
        ' (0.1 + 0.7) / 2 and 0.1 + 0.6 / 2 differ in the last bit
        host = Start(LabelDrawing & "Polyline 300
  Vertices = 0.1,0.2; 0.7,1.1
  Bulges = 0; 0
GeneralSegmentLabel 301
  StyleId = #203
  FeatureId = #300
  Ratio = 0.5
  AnchorLocation = 0.4,0.65,0
")
        ' The anchor at the segment's midpoint is still taken as lying on the straight segment,
        ' despite the rounding difference.
        Assert.Equal("""Line""", Lisp("(ce_GetLineOrCurveLabelProperties #301)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub AlignmentLabelGroupBecomesPointsWithStationsAndProfileElevations()
        host = Start(LabelDrawing)
        ' One COGO point per sub-entity of the group, returned as a list of ObjectIds.
        Dim ids = CType(host.CallLisp("(NET_AlignmentLabelToPoint #230)"), ResultBuffer).AsArray().Select(Function(v) CType(CType(v.Value, ObjectId).GetObject(OpenMode.ForRead), CogoPoint)).ToList()
        Assert.Equal({"0+00.00 Start", "0+80.00 PVI"}, ids.Select(Function(p) p.RawDescription))
        ' at the first station, the profile's start, the elevation is the start PVI's; at the PVI it is on the curve
        Assert.Equal(100, ids(0).Location.Z)
        ' At a parabola's PVI the curve lies A × L / 8 from it, with A = −3/98 − 0.05 ≈ −0.0806
        ' and L = 40, giving about 104 − 0.403 ≈ 103.597.
        Assert.Equal(104 + (-3 / 98 - 0.05) * 40 / 8, ids(1).Location.Z, 6)
        host.Stop()
    End Sub

    <Fact>
    Public Sub TangentStartLabelAtTheProfileStartTakesTheProfileElevation()
        host = Start(LabelDrawing & "LabelGroup 290
  FeatureId = #110
  LabelType = TangentStart
  StyleId = #200
LabelGroupSubEntity
  AnchorLocation = 0,0,0
  ReferenceTargets = 202=#130
")
        ' The group has one sub-entity, so exactly one point is made.
        Dim id = CType(CType(host.CallLisp("(NET_AlignmentLabelToPoint #290)"), ResultBuffer).AsArray().Single().Value, ObjectId)
        ' Station 0 is the start of Main FG, so the point takes the first PVI's elevation, 100.
        Assert.Equal(100, CType(id.GetObject(OpenMode.ForRead), CogoPoint).Location.Z)
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelCommandSettingsTakeKnownStylesOnly()
        host = Start(LabelDrawing)
        ' "Curve Std" is a general curve style and is accepted; the next call passes a general
        ' line style and is refused.
        Assert.Equal("nil", Lisp("(ce_UpdateAddSegmentCurveLabelCommandSettings ""Curve Std"")"))
        Assert.Equal("""Curve label style not found!""", Lisp("(ce_UpdateAddSegmentCurveLabelCommandSettings ""Line Std"")"))
        Assert.Equal("nil", Lisp("(ce_UpdateAddSegmentLineLabelsCommandSettings ""Line Std"")"))
        Assert.Equal("nil", Lisp("(ce_UpdateAddStationOffsetLabelCommandSettings ""Station Offset"")"))
        Dim settings = Db.AllObjects.OfType(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel).Single()
        Assert.Equal("Curve Std", settings.CurveLabelStyle)
        Assert.Equal("Line Std", Db.AllObjects.OfType(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels).Single().LineLabelStyle)
        Assert.Equal("Station Offset", Db.AllObjects.OfType(Of Autodesk.Civil.Settings.SettingsCmdAddAlignmentOffLbl).Single().StationOffsetLabelStyle)
        Assert.Equal("nil", Lisp("(ce_UpdateTagSettingsLineAndCurveStartingNumbers 10 20)"))
        ' With only the line number given the call refuses, and 582 shows the earlier 10 and 20
        ' kept, returned as reals.
        Assert.Equal("""Both line and curve numbers need to be provided.""", Lisp("(ce_UpdateTagSettingsLineAndCurveStartingNumbers 10)"))
        Assert.Equal("(10.0 20.0)", Lisp("(ce_GetTagSettingsLineAndCurveStartingNumbers)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub CorridorLinksSuperelevationAndTableFromTheCorridorData()
        host = Start(CorridorDrawing)
        ' Each TOP link becomes a pair of station, offset, elevation points; the first is the left
        ' link at station 0, from offset −3.5 at 99.93 to the centre line at 100.
        Assert.StartsWith("(""DatumList"" (((0.0 -3.5 99.93) (0.0 0.0 100.0)) ((0.0 0.0 100.0) (0.0 3.5 99.93)) ((50.0 -3.5 102.43)", Lisp("(NET_SeldadorGetCorridorStationOffsetElevationPoints #150 ""TOP"")"))
        ' the slopes, smoothing lengths and grade breaks of the eight segments; a segment the station does not set gives -99999
        Assert.Equal("(""SuperelevStaList"" ((""BeginFullSuper"" 100.0 ""Full super"" 0.04 0.04 -0.04 -0.04 -99999.0 -99999.0 -99999.0 -99999.0 " &
                     "10.0 -99999.0 -99999.0 -99999.0 -99999.0 -99999.0 -99999.0 -99999.0 ""False"" ""False"" ""False"" ""False"" ""True"" ""False"" ""False"" ""False"")))",
                     Lisp("(NET_SeldadorGetSuperelevationInfo #110)"))
        ' #150 is the corridor, not an alignment, so no superelevation data is found.
        Assert.Equal("nil", Lisp("(NET_SeldadorGetSuperelevationInfo #150)"))
        Dim xlsx = IO.Path.Combine(IO.Path.GetTempPath(), "road-" & Guid.NewGuid().ToString("N") & ".xlsx")
        ' Arguments: corridor, code ETW, five empty strings, link code TOP and the workbook path.
        Assert.Equal("""Success""", Lisp("(NET_SeldadorTableFromCorridor #150 ""ETW"" """" """" """" """" """" ""TOP"" """ & xlsx & """)"))
        Assert.True(IO.File.Exists(xlsx))
        ' the sheet left open for the user: a station per two rows, left edge offset over elevation, left cross fall
        Dim sheet = GetType(ceExcel).GetField("ExcelWorkSheet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(CorridorExportToExcel.oExcel)
        Assert.Equal({"0+000.00", "0+050.00", "0+100.00"}, {14, 16, 18}.Select(Function(r) CStr(sheet.Cells(r, 1).Value)))
        ' Row 16 is station 50: column 7 holds the left edge offset, and row 17 beneath it the
        ' elevation.
        Assert.Equal("-3.50", CStr(sheet.Cells(16, 7).Value))
        Assert.Equal("102.43", CStr(sheet.Cells(17, 7).Value))
        ' Cross fall from the centre line to the left edge at 50: (102.43 − 102.5) / 3.5 = −0.02,
        ' shown as −2.00%.
        Assert.Equal("-2.00%", CStr(sheet.Cells(16, 6).Value))
        ' With only the corridor and a code the arguments cannot be converted, and the call
        ' returns a message.
        Assert.Equal("""Error Converting passed values.""", Lisp("(NET_SeldadorTableFromCorridor #150 ""ETW"")"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub SectionViewRangesAreSetFromLisp()
        host = Start(LabelDrawing)
        ' The ranges are passed as strings and parsed by the function.
        Assert.Equal("""Success""", Lisp("(NET_SeldadorChangeViewportOffsets #260 ""12.5"" ""17.5"")"))
        Assert.Equal("""Success""", Lisp("(NET_SeldadorChangeViewportElevations #260 ""95"" ""105.5"")"))
        Dim sv = Db.AllObjects.OfType(Of SectionView).Single()
        Assert.Equal({12.5, 17.5, 95, 105.5}, {sv.OffsetLeft, sv.OffsetRight, sv.ElevationMin, sv.ElevationMax})
        ' Setting the ranges turns off both automatic range flags.
        Assert.False(sv.IsOffsetRangeAutomatic Or sv.IsElevationRangeAutomatic)
        ' two values instead of three leave the view as it is; a label is no section view
        Assert.Null(host.CallLisp("(NET_SeldadorChangeViewportOffsets #260 ""1"")"))
        Assert.Equal("nil", Lisp("(NET_SeldadorChangeViewportElevations #210 ""90"" ""100"")"))
        ' Neither refused call altered the view: the minimum elevation is still 95.
        Assert.Equal(95, sv.ElevationMin)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PointsOfAGroupArePlottedInTheChosenProfileView()
        host = Start("CogoPoint 300
  PointNumber = 1
  Location = 20,3,101
  RawDescription = TREE
CogoPoint 301
  PointNumber = 2
  Location = 70,-4,103
  RawDescription = POST
PointGroup 302
  Name = Along Main
  IncludeNumbers = 1-2
")
        ' the dialogs' answers, as the start program reads them: a missing block scale is refused first
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@select CePointGroupListBox1 0", "@click cmdOK", "@close ok",
            "@set txtBlockScale 1", "@set txtTextHeight 2", "@click cmdOK", "@click cmdOK", "")))
        host.RunCommand("CE_pts2profile")
        ' station 20 at elevation 101 in the view whose corner (0,-200) shows station 0 at 95, ten times exaggerated
        Dim marks = Db.AllObjects.OfType(Of DBPoint).Where(Function(p) Not p.IsErased).Select(Function(p) p.Position).ToList()
        ' The view's corner (0,-200) is station 0 at elevation 95 with vertical scale 10, so y =
        ' −200 + (101 − 95) × 10 = −140 and −200 + (103 − 95) × 10 = −120; Z keeps the point's
        ' elevation.
        Assert.Equal({New Autodesk.AutoCAD.Geometry.Point3d(20, -140, 101), New Autodesk.AutoCAD.Geometry.Point3d(70, -120, 103)}, marks)
        Dim texts = Db.AllObjects.OfType(Of DBText).Where(Function(t) Not t.IsErased).Select(Function(t) t.TextString.Trim()).ToList()
        ' Each text reads station, offset with side, elevation and description; +3 is left of
        ' eastbound Main and −4 is right.
        Assert.Equal({"0+20.00 3.00  LT 101.00 TREE", "0+70.00 4.00  RT 103.00 POST"}, texts)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PointsAreStillLabelledWhenTheirBlockFileIsMissing()
        host = Start("CogoPoint 300
  PointNumber = 1
  Location = 20,3,101
  RawDescription = TREE
PointGroup 302
  Name = Along Main
  IncludeNumbers = 1
")
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@select CePointGroupListBox1 0", "@set txtBlockName NOSUCHBLOCK",
            "@set txtBlockScale 1", "@set txtTextHeight 2", "@click cmdOK", "@click cmdOK", "")))
        host.RunCommand("CE_pts2profile")
        ' No block is inserted for the name that does not exist, yet the text below is still
        ' written.
        Assert.Empty(Db.AllObjects.OfType(Of BlockReference).Where(Function(b) Not b.IsErased))
        Assert.Equal({"0+20.00 3.00  LT 101.00 TREE"}, Db.AllObjects.OfType(Of DBText).Where(Function(t) Not t.IsErased).Select(Function(t) t.TextString.Trim()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub PointsAreLabelledWithTheirStationAlone()
        host = Start("CogoPoint 300
  PointNumber = 1
  Location = 20,3,101
  RawDescription = TREE
PointGroup 302
  Name = Along Main
  IncludeNumbers = 1
")
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@select CePointGroupListBox1 0", "@check chkOffset off", "@check chkElevation off",
            "@check chkDescriptor off", "@set txtBlockScale 1", "@set txtTextHeight 2", "@click cmdOK", "@click cmdOK", "")))
        host.RunCommand("CE_pts2profile")
        ' With offset, elevation and description turned off, only the station is written.
        Assert.Equal({"0+20.00"}, Db.AllObjects.OfType(Of DBText).Where(Function(t) Not t.IsErased).Select(Function(t) t.TextString.Trim()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub MultipleProfilesDialogListsTheDrawingsAlignmentsAndStyles()
        host = Start("TinSurface 240
  Name = EG
")
        ' Selects every alignment and sets 25 as the spacing before OK.
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@check chkSelectAll on", "@set txtDistanceBetween 25", "@click cmdOk", "")))
        ' The alignments come back sorted by name; EG is the drawing's only surface, and Design
        ' and Standard are its only profile and profile view styles.
        Assert.Equal("((""returncode"" ""OK"") (""spacing"" ""25"") (""surface"" ""EG"") (""layout"" 0.0) (""alignments"" (""Branch"" ""Main"")) (""profilestyle"" ""Design"") (""profileviewstyle"" ""Standard""))",
                     Lisp("(CE_CreateMultipleProfiles)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub ZFromCentrelineDialogClosedWithoutOkGivesNil()
        host = Start()
        ' the earlier confirmed answers come back in; the window is closed, not confirmed
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@close cancel", "")))
        Assert.Equal("nil", Lisp("(net_frmZCL (""returncode"" ""OK"") (""deltagrade"" 2.0))"))
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@click cmdOk", "")))
        ' Confirming with OK puts "returncode" "OK" into the returned list.
        Assert.Contains("(""returncode"" ""OK"")", Lisp("(net_frmZCL (""deltagrade"" 2.0))"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub ProfileStationsAreClassifiedAlongTangentsAndCurves()
        host = Start()
        Dim fg = Named(Of Profile)("Main FG")
        ' the 40 m crest at 80: its high point where the 5 % grade has turned level
        Dim crest = 60 + 0.05 * 40 / (0.05 + 3 / 98)
        Assert.Equal({"0 Start", "60 TanCurve", "80 PVI", Math.Round(crest, 3).ToString("0.###") & " HighPoint", "100 CurveTan", "178 End"},
                     fg.GetProfileStations().Select(Function(t) Math.Round(t.Item1, 3).ToString("0.###") & " " & t.Item2))
        ' a profile of one tangent, which is its first and its last entity, gets both ends
        Assert.Equal({"0 Start", "100 End"}, Named(Of Profile)("Branch FG").GetProfileStations().Select(Function(t) t.Item1.ToString("0.###") & " " & t.Item2))
        host.Stop()
    End Sub

    <Fact>
    Public Sub StationChecksFailBeyondTheAlignmentsEndsButSnapRoundingAtThem()
        host = Start()
        Dim main = Named(Of Alignment)("Main")
        Dim sta, off, x, y As Double
        ' Station −5 lies before Main's start, so the check fails.
        Assert.False(main.StationOffsetWithCheck(-5, 2, sta, off))
        ' Main ends at (150,50) heading north; (153,50) projects to that end and lies 3 m to its
        ' right, so the station snaps to the ending station with offset 3.
        Assert.True(main.StationOffsetWithCheck(150 + 3, 50, sta, off))
        Assert.Equal(main.EndingStation, sta, 9)
        Assert.Equal(3, off, 9)
        ' a station a hair past the end is taken as the end; one a metre past fails
        Assert.True(main.PointLocationWithCheck(main.EndingStation + 0.0000005, 0, x, y))
        Assert.Equal(150, x, 6)
        Assert.False(main.PointLocationWithCheck(main.EndingStation + 1, 0, x, y))
        host.Stop()
    End Sub

    <Fact>
    Public Sub APointInsideTheSegmentsBoxButOffItsLineIsNotOnTheLine()
        Dim p0 As New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0), p4 As New Autodesk.AutoCAD.Geometry.Point3d(4, 4, 0)
        ' (1,2) is inside the box of (0,0) and (4,4) but off the diagonal, so 0; (1,1) lies on it,
        ' so 1.
        Assert.Equal(0, qM_GeomUtility.solleRen_IsPointBelongToLine(p0, p4, New Autodesk.AutoCAD.Geometry.Point3d(1, 2, 0)))
        Assert.Equal(1, qM_GeomUtility.solleRen_IsPointBelongToLine(p0, p4, New Autodesk.AutoCAD.Geometry.Point3d(1, 1, 0)))
    End Sub

    <Fact>
    Public Sub LinkSlopeFallsAwayFromTheAxisOnEitherSide()
        Dim left As New CorridorLinkData
        left.LinkPointsSOE.AddRange({New Autodesk.AutoCAD.Geometry.Point3d(10, -2, 10), New Autodesk.AutoCAD.Geometry.Point3d(10, -5, 9.7)})
        ' The left link drops 0.3 m over the 3 m from offset −2 to −5, so −0.3 / 3 = −0.1.
        Assert.Equal(-0.1, left.LinkSlope, 9)
        Dim right As New CorridorLinkData
        right.LinkPointsSOE.AddRange({New Autodesk.AutoCAD.Geometry.Point3d(10, 5, 9.7), New Autodesk.AutoCAD.Geometry.Point3d(10, 2, 10)})
        ' The right link's points are listed outer first, yet its slope is also −0.1, so the slope
        ' is measured away from the axis whatever the point order; a link with no points gives 0.
        Assert.Equal(-0.1, right.LinkSlope, 9)
        Assert.Equal(0, New CorridorLinkData().LinkSlope)
    End Sub

    <Fact>
    Public Sub AlignmentSettingsDialogRefusesAnEmptyNameAndTheCurveFromArcTakesItsSite()
        host = Start(LabelDrawing)
        ' An empty name is refused and its message closed, then "Road B" is entered and confirmed.
        StandIn.CommandLine.SetInput(New IO.StringReader(String.Join(vbLf, "@set txtAlnName ", "@click cmdOK", "@close ok", "@set txtAlnName Road B", "@click cmdOK", "")))
        ' The result lists the name, layer "0" and the two style names.
        Assert.Equal("(""Road B"" ""0"" ""Standard"" ""Standard"")", Lisp("(CE_Create_Alignment_From_Pline)"))
        ' the test alignment "test" from the polyline 280 (old id 640), in the first site; the polyline is used up
        host.CallLisp("(CE_CreateProfileFromArc 640)")
        Dim t = Named(Of Alignment)("test")
        Assert.Equal(Named(Of Site)("Site 1").ObjectId, t.SiteId)
        ' Polyline 280 runs from (0,-100) to (60,-100), so the alignment is 60 m long.
        Assert.Equal(60, t.EndingStation, 9)
        ' The polyline is gone after the first call, so the second returns nothing.
        Assert.Null(host.CallLisp("(CE_CreateProfileFromArc 640)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub ActiveSiteFallsBackToTheDrawingsFirstSite()
        host = Start(LabelDrawing)
        ' A new ceApp with no site chosen returns the drawing's first site.
        Assert.Equal("Site 1", New ceApp().ActiveSite.Name)
        host.Stop()
    End Sub

    ''' <summary>The intersect-by-grade dialog loaded with stations 100/150/200, elevations 100/101/104, first grade 2 and the given second grade.</summary>
    Private Shared Function IntersectByGrade(slope2 As Decimal) As frmInstersectByGrade
        ' The values are wrapped in ListBegin and ListEnd, each added by name through
        ' ceResultBuffer.AddDecimalToResult in the order shown.
        Dim args As New ResultBuffer(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
        ' A 2 % first grade from elevation 100 at station 100 reaches 100 + 0.02 × 50 = 101 at
        ' station 150, matching the middle values.
        For Each v In {("startstation", 100D), ("startelevation", 100D), ("slope1", 2D), ("midelevation", 101D), ("midstation", 150D), ("slope2", slope2), ("endstation", 200D), ("endelevation", 104D)}
            ceResultBuffer.AddDecimalToResult(args, v.Item1, v.Item2)
        Next
        args.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
        Dim f As New frmInstersectByGrade
        f.LoadFormData(args)
        Return f
    End Function

    <Fact>
    Public Sub IntersectByGradeRefusesAMidStationAtTheStart()
        host = Start()
        Dim f = IntersectByGrade(2D)
        f.chkStation.Checked = True
        f.chkElevation.Checked = True
        f.chkSlope1.Checked = False
        f.chkSlope2.Checked = False
        ' A middle station equal to the start station leaves no first grade length, so OK is
        ' disabled.
        f.txtStationMid.Text = "100"
        Assert.False(f.cmdOk.Enabled)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub IntersectByGradeRefusesAFlatFirstGradeWithNoRiseAndCancelsWithAHalfTypedGrade()
        host = Start()
        Dim f = IntersectByGrade(-2D)
        f.chkElevation.Checked = True
        f.chkSlope2.Checked = False
        f.txtSlope1.Text = "0"
        ' a level first grade that never leaves the start elevation meets nowhere
        f.txtElevationMid.Text = "100"
        Assert.False(f.cmdOk.Enabled)
        f.txtSlope1.Text = "1.5"
        ' The appended "x" makes the text unreadable as a number, and the saved value stays at the
        ' last readable one.
        f.txtSlope1.Text = "1.5x"
        Dim saved = f.SaveFormData().AsArray().Select(Function(t) t.Value.ToString()).ToList()
        ' The saved list alternates names and values, so the value follows its name.
        Assert.Equal("1.5", saved(saved.IndexOf("slope1") + 1))
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub JoinAlignmentsCopiesACircularCurveAsOnePvi()
        ' Spur's profile rises 6%, then falls 2% past a circular curve of radius 500 at 1050 (BVC 1030, EVC 1070)
        host = Start("Alignment 170
  Name = Spur
  StyleId = #101
  Layer = Roads
  StartingStation = 1000
AlignmentLine
  Start = 150,60
  End = 150,160
Profile 171
  Name = Spur FG
  AlignmentId = #170
  StyleId = #103
ProfilePVI
  Station = 1000
  Elevation = 101
ProfilePVI
  Station = 1050
  Elevation = 104
  CurveType = aeccProfileArc
  Radius = 500
ProfilePVI
  Station = 1100
  Elevation = 103
")
        Dim f As New frmJoinAlignments
        f.Show()
        f.lstFirst.SelectedItem = "Main"
        f.lstSecond.SelectedItem = "Spur"
        f.rbnew.Checked = True
        f.txtNewAlignName.Text = "Joined"
        f.cmdOk.PerformClick()
        Dim joined = Named(Of Alignment)("Joined")
        Dim fg = Db.AllObjects.OfType(Of Profile).Single(Function(p) p.AlignmentId = joined.ObjectId)
        ' Main's three PVIs plus Spur's three: the circular curve at 1050 is copied as a single
        ' PVI carrying the curve.
        Assert.Equal(6, fg.PVIs.Count)
        f.Dispose()
        host.Stop()
    End Sub

End Class
