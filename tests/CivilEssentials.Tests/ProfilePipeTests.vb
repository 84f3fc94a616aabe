Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Pipes in profile views: drop pipes, crossing and linked labels, reports, rim update, flow direction, 3D polylines,
''' pressure pipes and the storm-sewer export, each run through the plug-in's own code on a hand-made drawing as the
''' start program runs it (prompt answers and dialog actions on its command line).
''' </summary>
Public Class ProfilePipeTests
    ''' <summary>
    ''' Alignment Main (a 120 m line east) with a finished ground profile and a profile view (10x exaggerated, its
    ''' lower left corner at 0,-200 showing elevation 90); network Storm: MH1, MH2, MH3 along it joined by P1 and P2;
    ''' network Sanitary: S1 crossing P2 at station 85. Each part is drawn in the view (handles 180 to 185). P2 is set to
    ''' flow uphill (end to start); MText 1B0 is an invert label at MH2; surface EG falls east from 101 to 99.5;
    ''' pressure network Water: pipes W1 and W2 joined by fitting Tee 1, fitting Elbow 1 at W1's start, a valve.
    ''' </summary>
    Private Const Drawing As String =
"LayerTableRecord 100
  Name = C-STRM
ProfileStyle 103
  Name = Standard
ProfileViewStyle 104
  Name = Standard
Alignment 110
  Name = Main
AlignmentLine
  Start = 0,0
  End = 120,0
Profile 130
  Name = Main FG
  AlignmentId = #110
  StyleId = #103
ProfilePVI
  Station = 0
  Elevation = 101
ProfilePVI
  Station = 120
  Elevation = 99
ProfileView 140
  Name = Main PV
  AlignmentId = #110
  StyleId = #104
  Location = 0,-200,0
  StationStart = 0
  StationEnd = 120
  ElevationMin = 90
  ElevationMax = 105
  VerticalScale = 10
Network 150
  Name = Storm
Structure 151
  Name = MH1
  NetworkId = #150
  Location = 10,0,100
  RimElevation = 100.5
  SumpElevation = 96
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Structure 152
  Name = MH2
  NetworkId = #150
  Location = 60,0,99
  RimElevation = 100
  SumpElevation = 95.5
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Structure 153
  Name = MH3
  NetworkId = #150
  Location = 110,0,98
  RimElevation = 99.2
  SumpElevation = 94.5
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 160
  Name = P1
  NetworkId = #150
  StartPoint = 10,0,97.15
  EndPoint = 60,0,96.65
  StartStructureId = #151
  EndStructureId = #152
  SizeName = 300 mm Concrete Pipe
Pipe 161
  Name = P2
  NetworkId = #150
  StartPoint = 60,0,96.55
  EndPoint = 110,0,96.05
  StartStructureId = #152
  EndStructureId = #153
  FlowDirectionMethod = EndToStart
  SizeName = 300 mm Concrete Pipe
Network 170
  Name = Sanitary
Pipe 171
  Name = S1
  NetworkId = #170
  StartPoint = 85,-20,95.2
  EndPoint = 85,20,95.0
  SizeName = 300 mm Concrete Pipe
ProfileViewPart 180
  ModelPartId = #160
  ProfileViewId = #140
ProfileViewPart 181
  ModelPartId = #161
  ProfileViewId = #140
ProfileViewPart 182
  ModelPartId = #171
  ProfileViewId = #140
ProfileViewPart 183
  ModelPartId = #151
  ProfileViewId = #140
ProfileViewPart 184
  ModelPartId = #152
  ProfileViewId = #140
ProfileViewPart 185
  ModelPartId = #153
  ProfileViewId = #140
MText 1B0
  Contents = INV
  Location = 58,-160,0
TinSurface 1A0
  Name = EG
  Vertices = -10,-30,101; 130,-30,99.5; 130,30,99.5; -10,30,101
LabelStyle 1A1
  Name = Depth Note
  Kind = GeneralNote
LabelStyleTextComponent
  Name = Note
  Contents = depth
PressurePipeNetwork 1F0
  Name = Water
PressureFitting 1F1
  Name = Elbow 1
  NetworkId = #1F0
  Location = 0,20,99
  PartDescription = 200 mm Elbow 90
  Material = PVC
PressurePipe 1F2
  Name = W1
  NetworkId = #1F0
  StartPoint = 0,20,99
  EndPoint = 40,20,98.6
  StartPartId = #1F1
  EndPartId = #1F3
  InnerDiameter = 0.2
  OuterDiameter = 0.22
  Material = PVC
  PartDescription = 200 mm PVC Pipe
PressureFitting 1F3
  Name = Tee 1
  NetworkId = #1F0
  Location = 40,20,98.6
PressurePipe 1F4
  Name = W2
  NetworkId = #1F0
  StartPoint = 40,20,98.6
  EndPoint = 70,50,98.3
  StartPartId = #1F3
  InnerDiameter = 0.2
  OuterDiameter = 0.22
PressureAppurtenance 1F5
  Name = Valve 1
  NetworkId = #1F0
  Location = 20,20,98.8
PressurePipeStyle 1F6
  Name = Standard
"

    Private host As HostStart.Host
    Private ReadOnly output As New StringWriter()

    ''' <summary>Starts the host on the drawing (with extra objects) and queues the command line's input.</summary>
    Private Function Start(extra As String, ParamArray input As String()) As Database
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "profilepipes-" & Guid.NewGuid().ToString("N") & ".dwg")
        File.WriteAllText(path, Drawing & extra)
        host = New HostStart.Host()
        Assert.True(host.Start(path, GetType(DropPipe).Assembly.Location))
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input) & vbLf))
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    Private Shared Function Obj(Of T As DBObject)(db As Database, handle As Integer) As T
        Return CType(db.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), T)
    End Function

    Private Shared Function Live(Of T As DBObject)(db As Database) As List(Of T)
        Return db.AllObjects.OfType(Of T)().Where(Function(o) Not o.IsErased).ToList()
    End Function

    ''' <summary>The drawn outline's vertices as "x,y" (6 decimals), in drawing order.</summary>
    Private Shared Function Vertices(pl As Polyline3d) As String
        Return String.Join(" ", Enumerable.Range(0, CInt(pl.EndParam) + 1).Select(Function(i) pl.GetPointAtParameter(i)).
            Select(Function(p) FormattableString.Invariant($"{Math.Round(p.X, 6)},{Math.Round(p.Y, 6)}")))
    End Function

    <Fact>
    Public Sub DropPipeDrawsTheDropOutlineAtTheStructureInTheProfileView()
        ' Specify a Depth (1 m, drawn 10 units in the 10x view), 0.2 m drop 2 m out; two pairs in one run.
        Dim db = Start("", "140", "184", "181", "@set txtDropSize 0.2", "@set txtDropOffset 2", "@check optSpecifyDepth on",
                       "@click cmdOK", "185", "181", "*cancel*")
        Call New DropPipe().MakeDropPipe()
        Dim pls = Live(Of Polyline3d)(db)
        ' MH2 (1.45 m across) at station 60; P2 leaves it east (downstream) from 96.55 (centre), falling 0.01 per m: its
        ' invert at the wall (60.725) is 96.39275 (Y -136.0725), at 62.725 96.37275, at 62.925 96.37075; the drop's top
        ' is 1 m below the wall point, its bottom 0.2 m lower.
        Assert.Equal("62.725,-136.2725 62.725,-146.0725 60.725,-146.0725 60.725,-148.0725 62.925,-148.0725 62.925,-136.2925", Vertices(pls(0)))
        ' MH3 at station 110; P2 comes in from the west (upstream), rising 0.01 per m away from MH3's 96.05: invert
        ' 95.90725 at the wall (109.275), 95.92725 at 107.275, 95.92925 at 107.075; again 1 m deep.
        Assert.Equal("107.275,-140.7275 107.275,-150.9275 109.275,-150.9275 109.275,-152.9275 107.075,-152.9275 107.075,-140.7075", Vertices(pls(1)))
        host.Stop()
    End Sub

    <Fact>
    Public Sub DropPipeDialogAsksAgainForAnEmptyDropSize()
        Dim db = Start("", "140", "184", "181", "@set txtDropSize", "@set txtDropOffset 2", "@check optSpecifyDepth on", "@click cmdOK",
                       "@close ok", "@set txtDropSize 0.2", "@click cmdOK", "*cancel*")
        Call New DropPipe().MakeDropPipe()
        Assert.Equal("62.725,-136.2725 62.725,-146.0725 60.725,-146.0725 60.725,-148.0725 62.925,-148.0725 62.925,-136.2925", Vertices(Live(Of Polyline3d)(db).Single()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub DropPipeMatchesTheLowestObvertAtTheStructure()
        ' P3 comes into MH2 from MH4 at station 40, from 98.3 down to 98.0 (centre): rising 0.015 per m away from MH2.
        Dim db = Start("Structure 154
  Name = MH4
  NetworkId = #150
  Location = 40,0,99.5
Pipe 162
  Name = P3
  NetworkId = #150
  StartPoint = 40,0,98.3
  EndPoint = 60,0,98
  StartStructureId = #154
  EndStructureId = #152
  SizeName = 300 mm Concrete Pipe
ProfileViewPart 186
  ModelPartId = #162
  ProfileViewId = #140
", "140", "184", "186", "@click cmdOK", "*cancel*")
        Call New DropPipe().MakeDropPipe()
        ' The lowest pipe end at MH2 is P2's (96.55, 0.3 m): obvert 96.7; P3's invert there is 97.85, so the depth is
        ' 1.15 (11.5 units). Drop the size of P3 (0.3 m), 1 m out; P3's invert 97.860875 at the wall (59.275, Y
        ' -121.39125), 97.875875 at 58.275 and 97.880375 at 57.975.
        Assert.Equal("58.275,-121.24125 58.275,-132.89125 59.275,-132.89125 59.275,-135.89125 57.975,-135.89125 57.975,-121.19625", Vertices(Live(Of Polyline3d)(db).Single()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub MoveStructureLabelsHangsTheLabelsOfTheLayerFromTheBottomOfTheView()
        Dim labels = "StructureProfileLabel 190
  FeatureId = #183
  LabelLocation = 10,-150,0
  Layer = C-LBL
StructureProfileLabel 191
  FeatureId = #184
  LabelLocation = 60,-120,0
  Layer = C-LBL
StructureProfileLabel 192
  FeatureId = #185
  LabelLocation = 110,-120,0
"
        Dim db = Start(labels, "191 61,-121")
        Assert.True(New MovePipeLabels().Pick_From_Profile("Pick a sample label to move"))
        ' the view's bottom is at -200: each label of the sample's layer is moved so its top is 1 unit above it
        Assert.Equal(-199.0, Obj(Of StructureProfileLabel)(db, &H190).LabelLocation.Y, 6)
        Assert.Equal(-199.0, Obj(Of StructureProfileLabel)(db, &H191).LabelLocation.Y, 6)
        Assert.Equal(-120.0, Obj(Of StructureProfileLabel)(db, &H192).LabelLocation.Y, 6)
        host.Stop()
    End Sub

    ''' <summary>Alignment Side, 5 m north of Main, with a profile that has a 40 m curve at station 60; its profile
    ''' superimposed on Main (drawn in Main's view); a station elevation label style and a marker style.</summary>
    Private Const Superimposed As String = "Alignment 1D0
  Name = Side
AlignmentLine
  Start = 0,5
  End = 120,5
Profile 1D1
  Name = Side FG
  AlignmentId = #1D0
ProfilePVI
  Station = 0
  Elevation = 100
ProfilePVI 1D3
  Station = 60
  Elevation = 103
  CurveType = aeccParabola
  CurveLength = 40
ProfilePVI
  Station = 120
  Elevation = 101
Profile 1D2
  Name = Side FG superimposed
  AlignmentId = #110
  DataSourceId = #1D1
LabelStyle 1C0
  Name = Sta Elev
  Kind = ProfileViewStationElevation
MarkerStyle 1C1
  Name = Cross
"

    <Fact>
    Public Sub SuperimposedLabelsFollowTheSourceProfileAtTheEndOfACommand()
        Dim db = Start(Superimposed, "160")
        Dim result = host.CallLisp("(NET_SuperimposedLabels #1D2" & String.Concat(Enumerable.Repeat(" ""True""", 6)) & String.Concat(Enumerable.Repeat(" ""Sta Elev"" ""Cross""", 6)) & ")")
        Assert.Equal("Success", CType(result, ResultBuffer).AsArray()(0).Value)
        ' two grade breaks (the ends) and the five points of the curve from 40 to 80
        Dim labels = Live(Of StationElevationLabel)(db)
        Assert.Equal(7, labels.Count)
        Dim bvc = labels.Single(Function(l) Math.Abs(l.LabelLocation.X - 40) < 0.000001)
        Assert.Equal(-200 + (102 - 90) * 10, bvc.LabelLocation.Y, 6)

        ' the source profile's curve PVI rises 1 m; the next command moves the label to the new curve start
        Using tr = db.TransactionManager.StartTransaction()
            Obj(Of ProfilePVI)(db, &H1D3).UpgradeOpen()
            Obj(Of ProfilePVI)(db, &H1D3).Elevation = 104
            tr.Commit()
        End Using
        host.Execute("CorrectPipeFlowDirection")
        Assert.Equal(-200 + (100 + 40 * 4 / 60 - 90) * 10, bvc.LabelLocation.Y, 6)
        host.Stop()
    End Sub

    <Fact>
    Public Sub InvertLabelLinkRewritesTheLabelWhenAPipeChangesAndIsSavedWithTheDrawing()
        Dim db = Start("", "161")
        host.Execute("(NET_InvertLabelAddLink #184 #1B0 #140 0 0 ""True"" ""1"" ""1"" ""False"" ""1"" ""INV "")")
        host.Execute("CorrectPipeFlowDirection")
        ' P2 turned to flow start to end: MH2 is redrawn, so its label lists the pipes' inverts there in station order
        Assert.Equal("INV 96.50W 300mm" & Environment.NewLine & "INV 96.40E 300mm", Obj(Of MText)(db, &H1B0).Contents)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "profilepipes-links-" & Guid.NewGuid().ToString("N") & ".dwg")
        db.SaveAs(path, DwgVersion.Current)
        host.Stop()
        Assert.Contains("1:InvertLabel", File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub CrossingLabelShowsTheClearanceAndIsRebuiltFromEitherPipe()
        Dim db = Start("", "140", "181", "182", "140", "182")
        host.Execute("(NET_Label_Pipe_Crossing)")
        ' at station 85 P2's centre is at 96.30 and S1's at 95.10; both are 0.4 m high outside
        Dim label = Live(Of MText)(db).Single(Function(m) m.Contents.StartsWith("Difference"))
        Assert.Equal("Difference is 0.80", label.Contents)
        Assert.True(New Point3d(85, -200 + ((96.3 + 95.1) / 2 - 90) * 10, 0).IsEqualTo(label.Location))
        ' S1 is lowered by 0.5 m: updating from S1 replaces the label
        Using tr = db.TransactionManager.StartTransaction()
            Dim s1 = Obj(Of Pipe)(db, &H171)
            s1.UpgradeOpen()
            s1.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -0.5)))
            tr.Commit()
        End Using
        Call New LabelPipeCrossing().UpdateLabelPipeCrossing()
        Assert.True(label.IsErased)
        Assert.Equal("Difference is 1.30", Live(Of MText)(db).Single(Function(m) m.Contents.StartsWith("Difference")).Contents)
        host.Stop()
    End Sub

    <Fact>
    Public Sub CrossingLabelTakesThePickedPipeOfTheSecondNetworkWhenTheFirstHasOneOfTheSameName()
        ' Sanitary's own P1 crosses P2 at station 75; Storm's P1 (listed first) only meets P2 at MH2
        Dim db = Start("Pipe 172
  Name = P1
  NetworkId = #170
  StartPoint = 75,-20,95.2
  EndPoint = 75,20,95.0
  SizeName = 300 mm Concrete Pipe
ProfileViewPart 187
  ModelPartId = #172
  ProfileViewId = #140
", "140", "181", "187", "140", "181")
        host.Execute("(NET_Label_Pipe_Crossing)")
        ' at station 75 P2's centre is at 96.40 and Sanitary P1's at 95.10; both are 0.4 m high outside
        Dim label = Live(Of MText)(db).Single(Function(m) m.Contents.StartsWith("Difference"))
        Assert.Equal("Difference is 0.90", label.Contents)
        Assert.True(New Point3d(75, -200 + ((96.4 + 95.1) / 2 - 90) * 10, 0).IsEqualTo(label.Location))
        ' Sanitary P1 is lowered by 0.5 m: updating from P2 rebuilds the label with the linked pipe
        Using tr = db.TransactionManager.StartTransaction()
            Dim p1 = Obj(Of Pipe)(db, &H172)
            p1.UpgradeOpen()
            p1.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -0.5)))
            tr.Commit()
        End Using
        Call New LabelPipeCrossing().UpdateLabelPipeCrossing()
        Assert.Equal("Difference is 1.40", Live(Of MText)(db).Single(Function(m) m.Contents.StartsWith("Difference")).Contents)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipeOverrideInAProfileViewIsKeptByTheViewForThatPipe()
        Dim db = Start("")
        ' NET_SeldadorPipeProfileView's work on a gravity pipe: the override of the pipe named in the view
        Using tr = db.TransactionManager.StartTransaction()
            Dim pv = Obj(Of ProfileView)(db, &H140)
            pv.UpgradeOpen()
            pv.SetPipeOverride(ObjectId.Null, Obj(Of Pipe)(db, &H161).Name, True)
            tr.Commit()
        End Using
        Dim drawn = Obj(Of ProfileView)(db, &H140).GraphOverrides.ToList()
        Assert.True(drawn.Single(Function(o) o.ProfileName = "P2").UseOverrideStyle)
        Assert.False(drawn.Single(Function(o) o.ProfileName = "P1").UseOverrideStyle)
        host.Stop()
    End Sub

    <Fact>
    Public Sub RimElevationUpdateSetsTheRimsFromTheRoadProfileAndCrossfall()
        ' Road runs 5 m south of the manholes; its finished ground falls from 101 to 99.8
        Dim road = "Alignment 1E0
  Name = Road
AlignmentLine
  Start = 0,-5
  End = 120,-5
Profile 1E1
  Name = Road FG
  AlignmentId = #1E0
ProfilePVI
  Station = 0
  Elevation = 101
ProfilePVI
  Station = 120
  Elevation = 99.8
"
        Dim db = Start(road, "@select cboAlignment Road", "@select cboProfile Road FG", "@check chkSelectAll on", "@set txtCrossfall 2",
                       "@click cmdOk", "@click cmdCancel")
        Using frm As New frmRimElevationUpdate
            AcApp.ShowModalDialog(frm)
        End Using
        ' 5 m left of the road at 2 % rises 0.1 m above the profile; the sumps stay
        Assert.Equal(101 - 1.2 * 10 / 120 + 0.1, Obj(Of [Structure])(db, &H151).RimElevation, 6)
        Assert.Equal(101 - 1.2 * 110 / 120 + 0.1, Obj(Of [Structure])(db, &H153).RimElevation, 6)
        Assert.Equal(94.5, Obj(Of [Structure])(db, &H153).SumpElevation, 6)
        host.Stop()
    End Sub

    <Fact>
    Public Sub RimElevationUpdateSetsTheRimOfAStructureOnTheCentreline()
        Dim db = Start("", "@select cboAlignment Main", "@select cboProfile Main FG", "@check chkSelectAll on", "@set txtCrossfall 2",
                       "@click cmdOk", "@click cmdCancel")
        Using frm As New frmRimElevationUpdate
            AcApp.ShowModalDialog(frm)
        End Using
        Assert.Equal(101 - 2 * 10 / 120.0, Obj(Of [Structure])(db, &H151).RimElevation, 6) ' MH1 lies on Main, offset 0
        host.Stop()
    End Sub

    <Fact>
    Public Sub CorrectFlowDirectionTurnsTheUphillPipe()
        Dim db = Start("", "160 161")
        host.Execute("CorrectPipeFlowDirection")
        Assert.Equal(FlowDirectionMethodType.StartToEnd, Obj(Of Pipe)(db, &H161).FlowDirectionMethod)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipeDepthReportWritesTheDepthsBelowTheSurface()
        Dim csv = IO.Path.Combine(IO.Path.GetTempPath(), "profilepipes-depth-" & Guid.NewGuid().ToString("N") & ".csv")
        Dim db = Start("", "@select TabControl1 1", "@check chkSelectAll on", "@select lstSurface 0", "@set txtFileName " & csv,
                       "@check chkOpenExcel off", "@check CheckBoxPlaceAvgDepthOnPlan on", "@click cmdOk")
        host.Execute("(ce_pipedepthreport)")
        Dim lines = File.ReadAllLines(csv)
        ' P1's invert falls from 97.0 to 96.5 under a surface falling 1.5 m over 140 m from 101 at x = -10: about 3.8 deep
        Assert.StartsWith("P1,0.3,MH1,MH2,", lines(1))
        Assert.Equal(3.77, CDbl(lines(1).Split(","c)(6)), 2)
        ' one average depth note per pipe, on the plan
        Assert.Equal(2, Live(Of NoteLabel)(db).Count)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipeDepthReportKeepsTheFirstDepthColumn()
        Dim csv = IO.Path.Combine(IO.Path.GetTempPath(), "profilepipes-depth-" & Guid.NewGuid().ToString("N") & ".csv")
        Start("", "@select TabControl1 1", "@check chkSelectAll on", "@select lstSurface 0", "@set txtFileName " & csv,
              "@set ReportIncrement 10", "@check chkOpenExcel off", "@click cmdOk")
        host.Execute("(ce_pipedepthreport)")
        Dim lines = File.ReadAllLines(csv)
        ' every depth is under 10, so all of it falls in the first column, 0 to 10
        Assert.Equal("Pipe Name,Pipe Size,From MH,To MH,Material,0.000-10.000,Average, Length, Min Depth, Max Depth", lines(0))
        Assert.Equal(3.77, CDbl(lines(1).Split(","c)(6)), 2)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipeDepthReportDeleteWithoutAHighlightedSavedSelectionDeletesNothing()
        Start("RegAppTableRecord 1F9" & vbLf & "  Name = runname" & vbLf,
              "@select TabControl1 1", "@select lstPipes 0", "@click cmdSaveSelection", "@set txtSavedSelectionName Run1", "@click cmdOk", "@click cmdLoad")
        ' Delete with nothing highlighted keeps the list open, and it is cancelled; then the report is closed
        Dim buttons As New Queue(Of String)({"cmdDelete", "cmdCancel"})
        Dim shown As Boolean
        Dim saved As String() = Nothing
        Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = System.Windows.Forms.Application.OpenForms.OfType(Of frmPipeEdit4LoadSelection)().LastOrDefault(Function(x) x.Visible)
                               If f IsNot Nothing AndAlso buttons.Count > 0 Then
                                   shown = True
                                   CType(f.Controls(buttons.Dequeue()), System.Windows.Forms.Button).PerformClick()
                               ElseIf f Is Nothing AndAlso shown AndAlso saved Is Nothing Then
                                   Dim frm = System.Windows.Forms.Application.OpenForms.OfType(Of frmPipeDepthReport)().Last()
                                   saved = frm.Controls.Find("lstSavedSelection", True).OfType(Of System.Windows.Forms.ListBox)().Last().Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                                   frm.Close()
                               End If
                           End Sub
        t.Start()
        host.Execute("(ce_pipedepthreport)")
        t.Dispose()
        Assert.Empty(buttons)
        Assert.Contains("Run1", saved)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipeThicknessTableReturnsTheEditedRowsOnOkOnly()
        Start("", "@cell dgvThickness 1 thickness 70", "@click cmdOK", "@click cmdCancel")
        Dim table = CType(host.CallLisp("(CE_PipeThicknessTable ((""0"" ""0.3"" ""50"") (""0.3"" ""0.6"" ""65"")))"), ResultBuffer)
        Assert.Equal({"0", "0.3", "50", "0.3", "0.6", "70"}, table.AsArray().Where(Function(v) v.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text).Select(Function(v) CStr(v.Value)).ToArray())
        Assert.Null(host.CallLisp("(CE_PipeThicknessTable ((""0"" ""0.3"" ""50"")))"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub ManholesAndInvertsListsThePipeEndsAndRimsOfTheNetwork()
        Start("", "@select lstNetworks 0", "@click rbSump", "@click cmdOk")
        Dim values = CType(host.CallLisp("(CE_frmMhsAndInverts)"), ResultBuffer).AsArray().Select(Function(v) v.Value).ToList()
        ' four pipe ends (inverts) then three manholes (sumps)
        Dim elevations = Enumerable.Range(1, values.Count - 1).Where(Function(i) Equals(values(i - 1), "elev")).Select(Function(i) Math.Round(CDbl(values(i)), 6)).ToArray()
        Assert.Equal({97.0, 96.5, 96.4, 95.9, 96.0, 95.5, 94.5}, elevations)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipePartExplorerDescribesTheDrawingsPipesAndPartsLists()
        Start("", "@show", "@click Button1")
        host.Execute("ce_pipepartexplorer")
        Assert.Contains("Pipe Part Data Record has 6 records", output.ToString())
        Assert.Contains("Parttype: 1", output.ToString())
        host.Stop()
    End Sub

    <Fact>
    Public Sub Pipe3DPolylinesFollowThePipeRun()
        Dim db = Start("", "@check chkSelectAll on", "@check RadioButtonFeatureLine on", "@check RadioButtonInvert on", "@check RadioButtonShouldAddAtCenter on", "@check RadioButtonContinuous on", "@click cmdRun")
        Dim result = Pipe3DPoly.RunCommand()
        Assert.Equal("", result)
        ' one feature line along the run P1 to P2 through the structure centres at the pipes' inverts
        Dim fl = Live(Of FeatureLine)(db).Single()
        Dim points = Enumerable.Range(0, CInt(fl.EndParam) + 1).Select(Function(i) fl.GetPointAtParameter(i)).ToList()
        Assert.Equal({New Point3d(10, 0, 97), New Point3d(60, 0, 96.5), New Point3d(60, 0, 96.4), New Point3d(110, 0, 95.9)}.Select(Function(p) p.ToString()), points.Select(Function(p) Round(p).ToString()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub Pipe3DPolylinesLoadASavedPipeSelection()
        Dim db = Start("RegAppTableRecord 1F9" & vbLf & "  Name = runname" & vbLf,
                       "@select lstPipes 0", "@click cmdSaveSelection", "@set txtSavedSelectionName Run1", "@click cmdOk", "@check chkSelectAll on",
                       "@click cmdLoad", "@select lstSavedSelections Run1", "@click OK",
                       "@check RadioButton3DPolyline on", "@check RadioButtonShouldAddAtCenter on", "@check RadioButtonContinuous on", "@click cmdRun")
        host.CallLisp("(NET_SeldadorCreatePipe3DPolys)")
        ' Run1 holds P1 alone: one 3D polyline between the centres of its structures
        Assert.Equal("10,0 60,0", Vertices(Live(Of Polyline3d)(db).Single()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub Pipe3DPolylinesLoadDialogStaysOpenWhenOkIsPressedWithNothingHighlighted()
        Dim db = Start("RegAppTableRecord 1F9" & vbLf & "  Name = runname" & vbLf,
                       "@select lstPipes 0", "@click cmdSaveSelection", "@set txtSavedSelectionName Run1", "@click cmdOk", "@check chkSelectAll on",
                       "@click cmdLoad", "@click OK", "@click OK", "@select lstSavedSelections Run1", "@click OK",
                       "@check RadioButton3DPolyline on", "@check RadioButtonShouldAddAtCenter on", "@check RadioButtonContinuous on", "@click cmdRun")
        host.CallLisp("(NET_SeldadorCreatePipe3DPolys)")
        ' the refusal keeps the list up, so Run1 (P1 alone) is then loaded
        Assert.Equal("10,0 60,0", Vertices(Live(Of Polyline3d)(db).Single()))
        host.Stop()
    End Sub

    <Fact>
    Public Sub Pipe3DPolylinesDeleteWithoutAHighlightedSavedSelectionDeletesNothing()
        Start("RegAppTableRecord 1F9" & vbLf & "  Name = runname" & vbLf,
              "@select lstPipes 0", "@click cmdSaveSelection", "@set txtSavedSelectionName Run1", "@click cmdOk", "@click cmdLoad")
        ' Delete with nothing highlighted keeps the list open, and it is cancelled; then the dialog is cancelled
        Dim buttons As New Queue(Of String)({"cmdDelete", "cmdCancel"})
        Dim shown As Boolean
        Dim saved As String() = Nothing
        Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = System.Windows.Forms.Application.OpenForms.OfType(Of frmPipeEdit4LoadSelection)().LastOrDefault(Function(x) x.Visible)
                               If f IsNot Nothing AndAlso buttons.Count > 0 Then
                                   shown = True
                                   CType(f.Controls(buttons.Dequeue()), System.Windows.Forms.Button).PerformClick()
                               ElseIf f Is Nothing AndAlso shown AndAlso saved Is Nothing Then
                                   Dim frm = System.Windows.Forms.Application.OpenForms.OfType(Of frmPipe3DPoly)().Last()
                                   saved = frm.Controls.Find("lstSavedSelection", True).OfType(Of System.Windows.Forms.ListBox)().Last().Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                                   frm.cmdCancel.PerformClick()
                               End If
                           End Sub
        t.Start()
        host.CallLisp("(NET_SeldadorCreatePipe3DPolys)")
        t.Dispose()
        Assert.Empty(buttons)
        Assert.Contains("Run1", saved)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PressurePipesGiveTheirPropertiesAndAFeatureLineAlongTheRun()
        Dim db = Start("")
        Dim props = CType(host.CallLisp("(NET_PipeDotNet #1F2)"), ResultBuffer).AsArray().Select(Function(v) v.Value).ToList()
        Assert.Equal(40.0, CDbl(props(props.IndexOf("distance2d") + 1)), 6)
        Assert.Equal("Tee 1", props(props.IndexOf("ConnectEndName") + 1))
        Assert.DoesNotContain("radius", props)
        ' W1 then W2 (its free end pulled back 1 mm) at the inverts, 0.1 m below the centre line
        Dim ids = CType(host.CallLisp("(NET_PressurePipeToFeatureLine ""Water"" ""Invert"")"), ResultBuffer)
        Dim fl = CType(CType(ids.AsArray().Single().Value, ObjectId).GetObject(OpenMode.ForRead), FeatureLine)
        Assert.Equal(New Point3d(0, 20, 98.9).ToString(), Round(fl.StartPoint).ToString())
        Assert.Equal(40 + Math.Sqrt(1800) - 0.001, fl.Length2D, 6)
        Assert.Equal("Unable to find pressure network: Nope", CType(host.CallLisp("(NET_PressurePipeToFeatureLine ""Nope"" ""Invert"")"), ResultBuffer).AsArray()(0).Value)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PressurePipeRunGoesOnFromTheFarEndOfAPipeWithoutFittings()
        ' W3 meets W2's free end with no fitting, so the walk from W1 finds it at W2's end: one run, one feature line.
        Start("PressurePipe 1F7
  Name = W3
  NetworkId = #1F0
  StartPoint = 70,50,98.3
  EndPoint = 100,50,98
")
        Assert.Single(CType(host.CallLisp("(NET_PressurePipeToFeatureLine ""Water"" ""Invert"")"), ResultBuffer).AsArray())
        host.Stop()
    End Sub

    Private Shared Function Round(p As Point3d) As Point3d
        Return New Point3d(Math.Round(p.X, 6), Math.Round(p.Y, 6), Math.Round(p.Z, 6))
    End Function

    <Fact>
    Public Sub StormSewerExportWritesOneElementFilePerStormYear()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "branorio-" & Guid.NewGuid().ToString("N"))
        Start("", "@check chkSelectAll on", "@set TextBoxFileName " & f, "@check CheckBoxUse10Year on", "@check CheckBoxUse100Year on",
              "@set TextBoxPipeRunName RUN A", "@click ButtonCreateFile", "@close ok", "@close ok")
        Assert.Equal("Success", BRANORIO.RunBRANORIO("help"))
        Assert.False(File.Exists(f & ".D50"))
        Dim d10 = File.ReadAllLines(f & ".D10")
        Assert.Equal({"0", "T1  RUN A"}, d10.Take(2))
        ' from the outlet (MH3, lowest) up: P2 then P1 reach MH1's invert 97.00, 0.30 m pipes (card 4)
        Assert.StartsWith("T2  Q100", File.ReadAllLines(f & ".D100")(2))
        Assert.Equal("R     102.90  97.00  4      .013", d10(7).TrimEnd())
        Assert.Equal("CD   4  4              0.30", d10.Last().TrimEnd())
        host.Stop()
    End Sub

    ''' <summary>Manhole MH0 to the south of MH1, and pipe P0 from it into MH1.</summary>
    Private Const PipeFromTheSouth As String =
"Structure 154
  Name = MH0
  NetworkId = #150
  Location = 10,-50,101
  RimElevation = 101.5
  SumpElevation = 97
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 162
  Name = P0
  NetworkId = #150
  StartPoint = 10,-50,98
  EndPoint = 10,0,97.3
  StartStructureId = #154
  EndStructureId = #151
  SizeName = 300 mm Concrete Pipe
"

    ''' <summary>Runs the storm sewer export (run RUN A, 10-year storm) on the drawing with the extra objects and the pipes the given dialog line chooses; returns the lines of its .D10 file.</summary>
    Private Function StormSewerD10(extra As String, Optional pipes As String = "@check chkSelectAll on") As String()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "branorio-" & Guid.NewGuid().ToString("N"))
        Start(extra, pipes, "@set TextBoxFileName " & f, "@check CheckBoxUse10Year on", "@set TextBoxPipeRunName RUN A", "@click ButtonCreateFile", "@close ok")
        Assert.Equal("Success", BRANORIO.RunBRANORIO("help"))
        Return File.ReadAllLines(f & ".D10")
    End Function

    <Fact>
    Public Sub StormSewerExportWritesABendAsItsDeflectionNotAFullTurnBack()
        ' P0 comes into MH1 from MH0 to the south, so P1 turns a quarter turn into it
        Assert.EndsWith(".00090.000 0", StormSewerD10(PipeFromTheSouth)(8).TrimEnd())
        host.Stop()
    End Sub

    <Fact>
    Public Sub StormSewerExportWritesNoBendForALastPipeRunningStraightAtABoxItStopsShortOf()
        ' P0, the last pipe, runs north from just short of catch basin CB0's north wall into MH1
        Dim d10 = StormSewerD10(PipeFromTheSouth.Replace("MH0", "CB0").Replace("10,-50,101", "10,-51.5,101").Replace("1200 mm dia Concentric Cylindrical Structure", "900 x 600 mm Rectangular Catch Basin"))
        ' its R card carries no angle point (the outline's tangent alone gave -90)
        Assert.Equal("R     154.00  97.85  4      .013", d10(d10.Length - 4).TrimEnd())
        host.Stop()
    End Sub

    <Fact>
    Public Sub StormSewerExportKeepsNoEmptyEngineerFromAnEmptyStoredList()
        Dim name = "Software\Civil Essentials"
        Dim stored As Object
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
            stored = key.GetValue("BRANORIOEngineers")
            key.SetValue("BRANORIOEngineers", "")
        End Using
        Try
            ' with no empty entry listed and selected, the typed name is added and saved alone
            Start("", "@set ComboBoxEngineer Ann", "@click ButtonAdd", "@click ButtonCancel")
            Assert.Equal("Success", BRANORIO.RunBRANORIO("help"))
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(name)
                Assert.Equal("Ann", key.GetValue("BRANORIOEngineers"))
            End Using
        Finally
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
                If stored Is Nothing Then key.DeleteValue("BRANORIOEngineers", False) Else key.SetValue("BRANORIOEngineers", stored)
            End Using
            host.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub StormSewerExportWritesTheAngleOfASingleLateralInTheFirstLateralsColumn()
        ' P0, P1 and P2 are picked; L1, outside the selection, comes into MH2 from the north
        Dim jx = StormSewerD10(PipeFromTheSouth & "Structure 155
  Name = MH4
  NetworkId = #150
  Location = 60,40,100
  RimElevation = 100.5
  SumpElevation = 97
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 163
  Name = L1
  NetworkId = #150
  StartPoint = 60,40,97.5
  EndPoint = 60,0,96.8
  StartStructureId = #155
  EndStructureId = #152
  SizeName = 300 mm Concrete Pipe
", "@select lstPipes 0,1,2").Single(Function(l) l.StartsWith("JX")).PadRight(80)
        Assert.NotEqual("", jx.Substring(62, 6).Trim())
        Assert.Equal("", jx.Substring(68, 6).Trim())
        host.Stop()
    End Sub

    <Fact>
    Public Sub GetPipesAndStructuresReturnsTheChosenPipes()
        Start("", "@check chkSelectAll on", "@click ButtonOK")
        ' ce_GetPipesAndStructures' work: the pipes chosen in the dialog, whose structures it then lists
        Dim pipes = BRANORIO.GetPipes("help").Cast(Of Autodesk.AECC.Interop.Pipe.AeccPipe)().ToList()
        Assert.Equal({"P1", "P2"}, pipes.Select(Function(p) p.Name))
        Assert.Equal("MH2", pipes(0).EndStructure.Name)
        host.Stop()
    End Sub

    <Fact>
    Public Sub LinksAreSavedReloadedAndDroppedWithTheirErasedParent()
        Dim db = Start("")
        host.Execute("(NET_InvertLabelAddLink #184 #1B0 #140 0 0 ""True"" ""1"" ""1"" ""False"" ""1"" ""INV "")")
        host.Execute("(NET_PipeInterferenceAddLink #161 #171 #1B0)")
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "profilepipes-links-" & Guid.NewGuid().ToString("N") & ".dwg")
        db.SaveAs(path, DwgVersion.Current)
        host.Stop()

        host = New HostStart.Host()
        Assert.True(host.Start(path, GetType(DropPipe).Assembly.Location))
        db = AcApp.DocumentManager.MdiActiveDocument.Database
        ' a drawing opened before the plug-in loads gets its links from C3DRLOADLINKS
        Assert.Equal(0, Initialization.m_linkManager.Count())
        host.Execute("C3DRLOADLINKS")
        Assert.Equal(2, Initialization.m_linkManager.Count())
        ' P2 changes: its interference label is remade by the (LISP) command sent when the command ends
        Using tr = db.TransactionManager.StartTransaction()
            Obj(Of Pipe)(db, &H161).UpgradeOpen()
            tr.Commit()
        End Using
        CommandLine.SetInput(New StringReader("160" & vbLf))
        host.Execute("CorrectPipeFlowDirection")
        Assert.Equal("CreatePipeInterferenceLabel", CommandLine.ReadLine())
        ' erasing MH2 in the view drops the invert label's link
        Using tr = db.TransactionManager.StartTransaction()
            Obj(Of ProfileViewPart)(db, &H184).UpgradeOpen()
            Obj(Of ProfileViewPart)(db, &H184).Erase()
            tr.Commit()
        End Using
        Assert.Equal(1, Initialization.m_linkManager.Count())
        host.Stop()
    End Sub

    <Fact>
    Public Sub InvertLabelTextFollowsTheOptionsAndTheSideThePipeLeavesTo()
        Start("")
        Dim north As New PipeInvertLabel With {.Invert = 99.254, .Radius = 0.25, .Angle = Math.PI / 2}
        Assert.Equal("N", north.Direction)
        north.FillLabelString(New InvertLabelInformation With {.SuffixText = "INV "})
        Assert.Equal("NINV 99.25", north.LabelString)
        Dim southWest As New PipeInvertLabel With {.Invert = 98.5, .Radius = 0.15, .Angle = Math.PI * 5 / 4}
        Assert.Equal("SW", southWest.Direction)
        southWest.FillLabelString(New InvertLabelInformation With {.UsePipeDirectionAsSuffix = True, .UseIncludePipeSize = True, .IncludeSpaces = True})
        Assert.Equal("98.50SW 300mm", southWest.LabelString)
        ' the options are kept as XML; unreadable text gives the defaults
        Assert.Equal("INV ", InvertLabelInformation.GetInvertLabelInfo(New InvertLabelInformation With {.SuffixText = "INV "}.ToString()).SuffixText)
        Assert.False(InvertLabelInformation.GetInvertLabelInfo("<broken").UseIncludePipeSize)
        host.Stop()
    End Sub

    <Fact>
    Public Sub PipesThatDoNotCrossInPlanGetNoLabel()
        Dim db = Start("", "140", "180", "182")
        host.Execute("(NET_Label_Pipe_Crossing)")
        Assert.DoesNotContain(Live(Of MText)(db), Function(m) m.Contents.StartsWith("Difference"))
        ' the LISP twin of the update takes exactly two pipe handles
        Assert.Equal(0, host.CallLisp("(NET_Update_Label_Pipe_Crossing ""181"")"))
        Assert.Contains("; error: too few arguments", output.ToString())
        host.Stop()
    End Sub

    <Fact>
    Public Sub DropPipeStopsWhenThePipeIsNotConnectedToTheStructure()
        Dim db = Start("", "140", "183", "181", "@show", "@close ok")
        Call New DropPipe().MakeDropPipe()
        Assert.Contains("Pipe and structure must be connected.", output.ToString())
        Assert.Empty(Live(Of Polyline3d)(db))
        host.Stop()
    End Sub

    <Fact>
    Public Sub LevelPipesKeepTheirFlowDirection()
        Dim db = Start("Pipe 1A5
  Name = L1
  NetworkId = #150
  StartPoint = 0,10,97
  EndPoint = 20,10,97
  FlowDirectionMethod = EndToStart
", "1A5 161")
        host.Execute("CorrectPipeFlowDirection")
        Assert.Equal(FlowDirectionMethodType.EndToStart, Obj(Of Pipe)(db, &H1A5).FlowDirectionMethod)
        Assert.Equal(FlowDirectionMethodType.StartToEnd, Obj(Of Pipe)(db, &H161).FlowDirectionMethod)
        host.Stop()
    End Sub

    <Fact>
    Public Sub StormSewerExportAsksForAStormYearBeforeWritingAnything()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "branorio-" & Guid.NewGuid().ToString("N"))
        Start("", "@check chkSelectAll on", "@set TextBoxFileName " & f, "@click ButtonCreateFile", "@show", "@close ok", "@click ButtonCancel")
        Assert.Equal("Success", BRANORIO.RunBRANORIO("help"))
        Assert.Contains("Please select a Rain Intensity.", output.ToString())
        Assert.Empty(IO.Directory.GetFiles(IO.Path.GetTempPath(), IO.Path.GetFileName(f) & "*"))
        host.Stop()
    End Sub
End Class
