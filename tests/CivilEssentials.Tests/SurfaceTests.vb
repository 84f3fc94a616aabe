' Runs the plug-in's surface, volume, label and watershed code against a small drawing written as
' text in the start program's format. Start copies that drawing into a temporary folder of its
' own, queues command-line answers and dialog actions, and starts a new Host session on it with
' the plug-in assembly. Tests then call LISP functions through Lisp, run commands, or drive forms
' directly by setting controls and clicking buttons, and each one ends with host.Stop. Answer can
' queue more input partway through a test, and later prompts and dialogs use it in order. Named
' finds a surface by name among the objects that are not erased, because some operations erase and
' rebuild objects.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The surface, volume and watershed jobs, run through the plug-in's LISP functions, commands and forms on a
''' hand-made drawing of two surfaces (EG sloping from 100 to 106 with a low point of 101 in the middle, FG flat at
''' 101), with prompt answers and dialog actions fed through the start program's command line.
''' </summary>
Public Class SurfaceTests
    ''' <summary>
    ''' Each record starts with a type and a handle, and its fields are indented below it. A #handle
    ''' refers to another record; the tests read these handles as hexadecimal, for example
    ''' &amp;H130. EG's corners and its low point at the centre form four triangles, FG's four
    ''' corners at 101 form two, the catchment boundary is 40 by 25 = 1000, the parcel is the square
    ''' from 20 to 60, and polyline 170 is the closed square from 10 to 90 at elevation 103.
    ''' </summary>
    Private Const Drawing As String = "SurfaceStyle 101
  Name = Standard
  PlanVisible = Boundary; Triangles
SurfaceStyle 102
  Name = Hide
TinSurface 110
  Name = EG
  Layer = 0
  StyleId = #101
  Vertices = 0,0,100; 100,0,102; 100,100,106; 0,100,104; 50,50,101
TinSurface 111
  Name = FG
  Layer = 0
  StyleId = #101
  Vertices = 0,0,101; 100,0,101; 100,100,101; 0,100,101
LabelStyle 120
  Name = Spot Elevation
  Kind = SurfaceSpotElevation
LabelStyleTextComponent 121
  Name = Elevation
  Contents = EL
SurfaceElevationLabel 130
  Layer = 0
  FeatureId = #110
  StyleId = #120
  Location = 50,50,101
  LabelLocation = 55,52,0
LabelStyle 140
  Name = Catchment
  Kind = Catchment
LabelStyleTextComponent 141
  Name = Text
  Contents = <[Name(CP)]>
Catchment 150
  Name = C-1
  Description = north lot
  Boundary = 0,0; 40,0; 40,25; 0,25
  RunoffCoefficient = 0.55
  TimeOfConcentration = 12.5
  TimeOfConcentrationCalculationMethod = User-Defined
  ReferenceSurfaceId = #110
CatchmentLabel 151
  Layer = 0
  FeatureId = #150
  StyleId = #140
Site 160
  Name = Lots
Parcel 161
  Name = Lot 1
  SiteId = #160
  Vertices = 20,20; 60,20; 60,60; 20,60
Polyline 170
  Layer = 0
  Vertices = 10,10; 90,10; 90,90; 10,90; 10,10
  Elevation = 103
"
    ''' <summary>
    ''' One host per instance, because each test starts and stops its own session.
    ''' </summary>
    Private host As HostStart.Host
    Private ReadOnly output As New StringWriter()

    ''' <summary>Opens the drawing in the plug-in's session, with the command line's next input lines.</summary>
    Private Function Start(ParamArray input As String()) As Database
        ' a folder of its own: the surface dialog keeps its parcel list beside the drawing
        Dim path = IO.Path.Combine(Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "surfaces-" & Guid.NewGuid().ToString("N"))).FullName, "site.dwg")
        ' Each run writes a fresh copy, so edits from an earlier test never carry over.
        File.WriteAllText(path, Drawing)
        CommandLine.Output = output
        ' The answers are queued before the host starts, so the first prompt or dialog takes the
        ' first line.
        Answer(input)
        host = New HostStart.Host
        ' Start returns False if the drawing or the plug-in cannot be loaded, and the test stops
        ' here in that case.
        Assert.True(host.Start(path, GetType(SurfaceFunctions).Assembly.Location))
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    Private Shared Sub Answer(ParamArray input As String())
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
    End Sub

    Private Function Lisp(text As String) As String
        Return HostStart.Lisp.Print(host.CallLisp(text))
    End Function

    Private Shared Function Named(Of T As Surface)(db As Database, name As String) As T
        ' Single throws when no surface, or more than one, of type T has the name; erased surfaces
        ' are skipped because they remain in AllObjects.
        Return db.AllObjects.OfType(Of T)().Single(Function(s) Not s.IsErased AndAlso s.Name = name)
    End Function

    <Fact>
    Public Sub LispFunctionsQueryAndBuildSurfaces()
        Dim db = Start()
        ' Only the two surfaces are listed, in drawing order.
        Assert.Equal("(""EG"" ""FG"")", Lisp("(net_surftest)"))
        ' four triangles around the low point, three corners each
        Assert.Equal(12, Lisp("(NET_GetSurfaceTriangles ""EG"")").Split({"("c}).Length - 2)
        Dim contour = Lisp("(NET_ExtractSurfaceContoursAtElevation #110 103.0)")
        ' The contour is the only polyline apart from 170, and it is returned as its entity name.
        Dim pl = db.AllObjects.OfType(Of Polyline).Single(Function(p) p.Handle.Value <> &H170)
        Assert.Equal("<Entity name: " & pl.Handle.ToString() & ">", contour)
        Assert.Equal(103, pl.Elevation)
        ' the comparison surface FG against the base EG: fill where FG is above EG
        Assert.Equal("""tempvol""", Lisp("(NET_Create3dVolumeSurface ""EG"" ""FG"")"))
        Dim vol = Named(Of TinVolumeSurface)(db, "tempvol")
        ' The volume statistics are read late-bound by property name.
        Assert.Equal(625, CDbl(CallByName(vol.Statistics, "FillVolume", CallType.Get)), 6)
        Assert.Equal(13958.333333, CDbl(CallByName(vol.Statistics, "CutVolume", CallType.Get)), 5)
        Lisp("(NET_CopyPointsSurfaceToSurface ""EG"" ""FG"")")
        ' After copying EG's vertices into FG, FG reads 104 at (0,100), which is EG's corner
        ' elevation and not FG's own 101.
        Assert.Equal(104, Named(Of TinSurface)(db, "FG").FindElevationAtXY(0, 100), 6)
        ' a new surface bounded by (and broken along) the polyline given by its entity name
        Lisp("(NET_AddTinSurface ""0"" ""from pline"" ""0"" ""S"" ""Standard"" #170)")
        ' The new surface takes the polyline's elevation of 103, so its centre, inside the
        ' polyline, reads 103.
        Assert.Equal(103, Named(Of TinSurface)(db, "S").FindElevationAtXY(50, 50), 6)
        host.Stop()
    End Sub

    <Fact>
    Public Sub CreationDialogsReturnTheChosenSurfaceAndSettings()
        ' Selecting index 1 picks FG. Only the name and the offset amount are set here; the other
        ' list items are the dialog's defaults.
        Start("@select lstSurface 1", "@set txtSurfaceName OFFS", "@set txtOffsetAmount 2.5", "@click cmdOk")
        Assert.Equal("(""OK"" ""FG"" ""OFFS"" ""2.5"" ""SURFACEBOUNDARY"" ""Offset Surface"" ""0"" ""Standard"" T nil nil 10.0)", Lisp("(NET_OffsetSurface)"))
        Dim src = IO.Path.GetTempFileName(), dst = IO.Path.GetTempFileName()
        File.WriteAllText(src, "<LandXML><CgPoints><CgPoint name=""1"">1000 2000 50</CgPoint></CgPoints></LandXML>")
        ' Each CgPoint's X and Y are multiplied by 1.5 and Z is kept: 1000 2000 50 becomes 1500
        ' 3000 50, with a count of 1 in the message.
        Assert.Equal("""1 coordinates scaled by 1.5 into " & dst & """", Lisp("(ce_GridToGround """ & src & """ """ & dst & """ 1.5)"))
        Assert.Contains(">1500 3000 50<", File.ReadAllText(dst))
        ' OK with no surface chosen is refused until one is chosen
        Answer("@set txtSurfaceName G2G", "@select cboSurfaceStyle 0", "@set txtOffsetAmount 1.5", "@click cmdOk", "@close ok", "@select lstSurface 0", "@click cmdOk")
        Assert.Equal("(""OK"" ""EG"" ""G2G"" ""1.5"" ""Transformation Surface"" ""0"" ""Standard"" T nil nil 10.0)", Lisp("(NET_GridToGround)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfToggleHidesEverySurfaceAndThenRestoresItsStyle()
        Dim db = Start()
        Using tr = db.TransactionManager.StartTransaction()
            ' FG is given Hide first, so the second toggle must restore each surface's own earlier
            ' style and not one style for all.
            Named(Of TinSurface)(db, "FG").Style = "Hide"
            tr.Commit()
        End Using
        SurfacesToggle.RunCommand()
        ' The first toggle hides every surface, and the second puts back Standard on EG and Hide
        ' on FG.
        Assert.All({"EG", "FG"}, Sub(n) Assert.Equal("Hide", Named(Of TinSurface)(db, n).Style))
        SurfacesToggle.RunCommand()
        Assert.Equal("Standard", Named(Of TinSurface)(db, "EG").Style)
        Assert.Equal("Hide", Named(Of TinSurface)(db, "FG").Style)
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelsExportedFromOneSurfaceAreImportedOnAnother()
        ' Each export prompts for a selection, answered "all".
        Dim db = Start("all", "all")
        Dim file = IO.Path.GetTempFileName(), nez = IO.Path.GetTempFileName()
        Lisp("(NET_SeldadorExportSurfaceLabels """ & file & """)")
        Lisp("(NET_SeldadorExportSurfaceLabelsNEZ """ & nez & """)")
        ' The NEZ file holds the label's point as x,y,z, here 50,50,101.
        Assert.Equal("50,50,101", IO.File.ReadAllText(nez).Trim())
        Assert.Contains("|SurfaceName:EG", IO.File.ReadAllText(file))
        ' The mapping moves labels from EG to FG. The new label keeps the exported label location
        ' (55,52,0); the original label 130 is left out by its handle.
        Lisp("(NET_SeldadorImportSurfaceLabels """ & file & """ ""SurfaceName|EG|FG"" ""SurfaceName|EG"")")
        Dim made = db.AllObjects.OfType(Of SurfaceElevationLabel)().Single(Function(l) Not l.IsErased AndAlso l.Handle.Value <> &H130)
        Assert.Equal(Named(Of TinSurface)(db, "FG").ObjectId, made.FeatureId)
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(55, 52, 0), made.LabelLocation)
        host.Stop()
    End Sub

    <Fact>
    Public Sub NEZExportWithoutAFileNameKeepsTheLabelExportBesideTheDrawing()
        ' The folder is unique to this run, so the only .txt files in it are the two default
        ' exports.
        Dim db = Start("all", "all")
        ' no file name: each export writes its default file beside the drawing
        Lisp("(NET_SeldadorExportSurfaceLabels """")")
        Lisp("(NET_SeldadorExportSurfaceLabelsNEZ """")")
        Dim files = Directory.GetFiles(Path.GetDirectoryName(db.OriginalFileName), "*.txt").Select(Function(f) File.ReadAllText(f)).ToList()
        Assert.Contains(files, Function(t) t.Contains("|SurfaceName:EG"))
        Assert.Contains(files, Function(t) t.Trim() = "50,50,101")
        host.Stop()
    End Sub

    <Fact>
    Public Sub MovingALabelToAnotherSurfaceKeepsItsOverriddenText()
        Dim db = Start()
        Using tr = db.TransactionManager.StartTransaction()
            ' The override is set on text component 121 of label 130 before the label moves.
            CType(tr.GetObject(db.TryGetObjectId(&H130), OpenMode.ForWrite), SurfaceElevationLabel).SetTextComponentOverride(db.TryGetObjectId(&H121), "TOP")
            tr.Commit()
        End Using
        ' Moving the label to FG (#111) may rebuild it, so the check takes the one label that is
        ' not erased rather than going by handle, and the override must carry over.
        Lisp("(NET_SeldadorSetLabeledSurface #130 #111)")
        Dim made = db.AllObjects.OfType(Of SurfaceElevationLabel)().Single(Function(l) Not l.IsErased)
        Assert.Equal("TOP", made.GetTextComponentOverride(db.TryGetObjectId(&H121)))
        host.Stop()
    End Sub

    ''' <summary>Runs the pond storage dialog on the first surface from the start to the end elevation by the increment, exporting to the CSV file; returns the dialog.</summary>
    Private Shared Function PondStorage(start As String, [end] As String, increment As String, csv As String) As frmPondStageStorage
        ' The form is shown before the fields are filled, then OK runs synchronously through
        ' PerformClick. The text fields are parsed by the form, so the current culture decides how
        ' they are read.
        Dim f As New frmPondStageStorage
        f.Show()
        f.cboSurface.SelectedIndex = 0
        f.txtStart.Text = start
        f.txtEnd.Text = [end]
        f.txtIncrement.Text = increment
        f.chkExportData2CSV.Checked = True
        f.txtExportData2CSV.Text = csv
        f.cmdOk.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub PondStorageTabulatesTheVolumeBelowEachElevation()
        ' "0,0" answers the prompt for the table's location.
        Dim db = Start("0,0")
        Dim csv = IO.Path.GetTempFileName()
        Dim f = PondStorage("100", "104", "2", csv)
        ' One row per elevation from 100 to 104 in steps of 2. At 100 nothing of EG lies below,
        ' since its lowest vertex is 100, so the volume is 0.
        Assert.Equal({"Pond Stage Storage Analysis", "Elevation,Volume,Area", "100,0,0", "102,4111.11,0", "104,17666.67,0"}, IO.File.ReadAllLines(csv))
        ' the temporary surfaces are gone, the table stays
        Assert.Equal(2, db.AllObjects.OfType(Of Surface)().Count(Function(s) Not s.IsErased))
        ' Five rows: the title, the header and three elevations.
        Assert.Equal(5, db.AllObjects.OfType(Of Table)().Single().NumRows)
        f.Dispose()
        ' steps of 0.1 on a system with a decimal comma: points in the CSV, and no second row at the end
        Answer("0,0")
        ' The culture is restored in Finally, so a failure does not leave de-DE set for later
        ' tests on this thread.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' In de-DE "100,3" and "0,1" read as 100.3 and 0.1. Summing 0.1 in binary floating
            ' point does not land exactly on 100.3, and the rows must still end with a single
            ' 100.3.
            PondStorage("100", "100,3", "0,1", csv).Dispose()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal({"Pond Stage Storage Analysis", "Elevation,Volume,Area", "100,0,0", "100.1,0.62,0", "100.2,5,0", "100.3,16.87,0"}, IO.File.ReadAllLines(csv))
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfaceDialogBuildsALoweredSurfaceUnderTheParcels()
        Dim db = Start()
        Dim f As New frmSurface
        f.Show()
        ' The surface list holds exactly the drawing's two surfaces, in order.
        Assert.Equal({"EG", "FG"}, f.cboSurf.Items.Cast(Of String)().ToArray())
        f.cboParcel.SelectedIndex = 0
        f.txtDepth.Text = "-2"
        ' Appending puts the selected parcel (Lot 1) and its depth of -2 on the list that OK
        ' builds from.
        f.cmdAppend.PerformClick()
        f.txtOutputSurf.Text = "Pregrade"
        f.cmdOK.PerformClick()
        Dim pregrade = Named(Of TinSurface)(db, "Pregrade")
        ' inside the parcel the new surface is EG lowered by 2, outside it is EG
        Assert.Equal(Named(Of TinSurface)(db, "EG").FindElevationAtXY(40, 40) - 2, pregrade.FindElevationAtXY(40, 40), 3)
        Assert.Equal(Named(Of TinSurface)(db, "EG").FindElevationAtXY(90, 10), pregrade.FindElevationAtXY(90, 10), 3)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfaceDialogTakesASiteWithoutParcels()
        Start()
        ' The site is added through the COM interop document, so it has no parcels.
        CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument).Sites.Add("Open Space")
        Dim f As New frmSurface
        f.Show()
        f.cboSite.SelectedItem = "Open Space"
        ' Choosing that site must empty the parcel list and raise no error.
        Assert.Empty(f.cboParcel.Items)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfaceDialogListsAParcelWithALongNameOnce()
        ' "@click OK" dismisses the message that refuses the second append.
        Dim db = Start("@click OK")
        db.AllObjects.OfType(Of Parcel)().Single().Name = "Lot 1 of the North Phase Subdivision"
        Dim f As New frmSurface
        f.Show()
        f.txtDepth.Text = "-2"
        f.cmdAppend.PerformClick()
        ' appending it again is refused with a message
        f.txtDepth.Text = "5"
        f.cmdAppend.PerformClick()
        ' The entry is the parcel's full name, a bar, and the depth padded with two decimals; the
        ' refused second append leaves the depth at -2.
        Assert.Equal({"Lot 1 of the North Phase Subdivision|  -2.00"}, f.lstParcel.Items.Cast(Of String)())
        f.lstParcel.SelectedIndex = 0
        ' Selecting the entry writes its depth back into the text box.
        Assert.Equal(-2, CDbl(f.txtDepth.Text))
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfaceDialogSaysSoWhenTheGridMissesTheSurface()
        Dim db = Start("@click OK")
        Using tr = db.TransactionManager.StartTransaction()
            ' The tiny triangle lies between 0.2 and 0.8, so it does not contain (0,0).
            Dim tiny = CType(tr.GetObject(TinSurface.Create("Tiny", Named(Of TinSurface)(db, "EG").StyleId), OpenMode.ForWrite), TinSurface)
            tiny.AddVertices(New Autodesk.AutoCAD.Geometry.Point3dCollection({New Autodesk.AutoCAD.Geometry.Point3d(0.2, 0.2, 100), New Autodesk.AutoCAD.Geometry.Point3d(0.8, 0.2, 100), New Autodesk.AutoCAD.Geometry.Point3d(0.5, 0.8, 100)}))
            tr.Commit()
        End Using
        Dim f As New frmSurface
        f.Show()
        ' sampling only the grid, whose one position (0,0) is off the small surface
        f.cboSurf.SelectedItem = "Tiny"
        f.cmdAppend.PerformClick()
        f.txtOutputSurf.Text = "Pregrade"
        f.cmdOK.PerformClick()
        ' No Pregrade surface is made; the queued "@click OK" dismisses the message that explains
        ' why.
        Assert.DoesNotContain(db.AllObjects.OfType(Of TinSurface)(), Function(s) s.Name = "Pregrade")
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub SurfaceDialogFindsAPointInAParcelWiderThanTheRayMargin()
        ' The form is only constructed, not shown, and no host is started, so IsPtinPL is tested
        ' alone.
        Dim f As New frmSurface
        ' a parcel 2000 long, as Parcel2PL gives it: x,y pairs, closed
        Assert.True(f.IsPtinPL(New Double() {1500, 5}, New Double() {0, 0, 2000, 0, 2000, 10, 0, 10, 0, 0}))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub SurfaceDialogBuildsTheSurfaceWhenAParcelOutlineCannotBeOffset()
        Dim db = Start()
        ' a parcel of the site with no boundary: its outline is one point, which no distance offsets
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.ModelSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' The bare parcel shares Lot 1's site, so it appears in the dialog's parcel list.
            Dim bare As New Parcel With {.Name = "Lot 2", .SiteId = db.AllObjects.OfType(Of Parcel)().Single().SiteId}
            ms.AppendEntity(bare)
            tr.AddNewlyCreatedDBObject(bare, True)
            tr.Commit()
        End Using
        Dim f As New frmSurface
        f.Show()
        f.cboParcel.SelectedItem = "Lot 2"
        f.txtDepth.Text = "-2"
        f.cmdAppend.PerformClick()
        f.txtOutputSurf.Text = "Pregrade"
        ' OK runs on a thread of its own, so that an offset retried without end fails the test instead of hanging it
        Dim ok As New Threading.Thread(Sub() f.cmdOK.PerformClick()) With {.IsBackground = True}
        ' As a background thread it does not keep the test process alive if it never ends.
        ok.Start()
        ' Join returns False after 60 seconds if the click is still running, which fails the test.
        Assert.True(ok.Join(TimeSpan.FromSeconds(60)))
        Assert.Contains(db.AllObjects.OfType(Of TinSurface)(), Function(s) Not s.IsErased AndAlso s.Name = "Pregrade")
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ChangeStyleDialogSetsTheStyleAndTheElevationRegions()
        ' The two "@click OK" answers dismiss the messages after the style change and after the
        ' interval change.
        Dim db = Start("@click OK", "@click OK")
        Dim f As New frmChangeStyle
        f.Show()
        Assert.Equal("106", f.dgSurfaces.Rows(0).Cells(2).Value)
        f.dgSurfaces.CurrentCell = f.dgSurfaces.Rows(0).Cells(0)
        f.lstSurfStyles.Text = "Hide"
        f.cmdChangeStyles.PerformClick()
        Assert.Equal("Hide", Named(Of TinSurface)(db, "EG").Style)
        f.txtIntervals.Text = "4"
        f.txtIntDepth.Text = "1"
        ' Reset rebuilds the bands from 4 intervals of depth 1, and Change applies them to the
        ' selected surface.
        f.cmdReset.PerformClick()
        f.cmdChange.PerformClick()
        Dim regions = Named(Of TinSurface)(db, "EG").SurfaceAnalysis.ElevationAnalysis.ElevationRegions
        Assert.Equal(10, regions(0).Color)
        Assert.Equal(-2, regions(0).MinimumElevation)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ChangeStyleDialogReportsABandThatCannotBeApplied()
        ' "@show" prints the error dialog's contents to the output, and "@click OK" closes it.
        Start("@show", "@click OK")
        Dim f As New frmChangeStyle
        f.Show()
        f.dgSurfaces.CurrentCell = f.dgSurfaces.Rows(0).Cells(0)
        f.txtIntervals.Text = "4"
        f.txtIntDepth.Text = "1"
        f.cmdReset.PerformClick()
        ' a colour typed as a word cannot be given to its region: the error shows, not the success message
        f.vsInts.Rows(1).Cells(2).Value = "red"
        f.cmdChange.PerformClick()
        Assert.Contains("Error changing elevation intervals", output.ToString())
        Assert.DoesNotContain("Done Changing Elevation Intervals!", output.ToString())
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub ChangeStyleDialogKeepsTheStyleWhenTheTypedNameIsNoStyle()
        ' "@click OK" dismisses the message about the unknown style name.
        Dim db = Start("@click OK")
        Dim f As New frmChangeStyle
        f.Show()
        Dim style = Named(Of TinSurface)(db, "EG").Style
        f.dgSurfaces.CurrentCell = f.dgSurfaces.Rows(0).Cells(0)
        f.lstSurfStyles.Text = "No Such Style"
        f.cmdChangeStyles.PerformClick()
        ' The surface keeps the style it had before the click.
        Assert.Equal(style, Named(Of TinSurface)(db, "EG").Style)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub CatchmentAndWatershedJobsReadTheDrawing()
        ' "@show" prints the watershed dialog's controls to the output, and "@close cancel" closes
        ' it.
        Start("@show", "@close cancel")
        ' The list gives name, description, the area 1000.00 from the 40 by 25 boundary, a second
        ' area figure, three empty fields, the reference surface, the coefficient and time to
        ' three decimals, and the method.
        Assert.Equal("(""C-1"" ""north lot"" ""1000.00"" ""10763.91"" """" """" """" ""EG"" ""0.550"" ""User-Defined"" ""12.500"")", Lisp("(NET_SeldadorCatchmentInformation #150)"))
        Assert.Equal("""0.550""", Lisp("(NET_SeldadorCatchmentCoefficient #150)"))
        WatershedAreaDelineation.RunCommand()
        ' The printed control line shows that EG is selected from the list of EG and FG.
        Assert.Contains("ComboBoxSurfaceList (ComboBox): ""EG"" of [EG, FG]", output.ToString())
        host.Stop()
    End Sub

    <Fact>
    Public Sub WatershedButtonsWaitForAWatershed()
        ' the dialog opens with no watershed: zoom does nothing
        Start("@click ButtonWatershedZoomTo", "@close cancel")
        WatershedAreaDelineation.RunCommand()
        Assert.DoesNotContain("; error:", output.ToString())
        host.Stop()
    End Sub

    <Fact>
    Public Sub ElevationOutsideTheDatumCountsAsOver()
        Dim db = Start()
        Using tr = db.TransactionManager.StartTransaction()
            ' The extra vertex at (150,50) is outside EG, which spans 0 to 100.
            Named(Of TinSurface)(db, "FG").AddVertices(New Autodesk.AutoCAD.Geometry.Point3dCollection({New Autodesk.AutoCAD.Geometry.Point3d(150, 50, 101)}))
            tr.Commit()
        End Using
        ' FG's points: over are the one above EG's (0,0) and the one outside EG, under those below EG's other corners
        Dim overUnder = Lisp("(NET_GetOutputPointsOverUnder #111 #110)")
        Dim split = overUnder.IndexOf(")) (")
        Assert.All({"(0.0 0.0 101.0)", "(150.0 50.0 101.0)"}, Sub(p) Assert.Contains(p, overUnder.Substring(0, split + 1)))
        Assert.All({"(100.0 0.0 101.0)", "(100.0 100.0 101.0)", "(0.0 100.0 101.0)"}, Sub(p) Assert.Contains(p, overUnder.Substring(split)))
        host.Stop()
    End Sub

    <Fact>
    Public Sub GridToGroundNamesWhatIsMissing()
        Start()
        ' A call with only a source file names the missing arguments, and a source file that does
        ' not exist is reported before anything is written.
        Assert.Equal("""No to xml file provided or scale factor""", Lisp("(ce_GridToGround ""a.xml"")"))
        Assert.Equal("""File does not exist.""", Lisp("(ce_GridToGround ""/nonexistent.xml"" ""b.xml"" 1.0)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub OffsetDialogRefusesAnEmptyNameAndCancels()
        ' OK with an empty name shows a message, dismissed by "@click OK"; Cancel then makes the
        ' function return "CANCEL".
        Start("@set txtSurfaceName ", "@click cmdOk", "@click OK", "@click cmdCancel")
        Assert.Equal("""CANCEL""", Lisp("(NET_OffsetSurface)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub OffsetDialogAsksForTheSurfaceToOffset()
        ' Name and amount are set but no surface is chosen, so OK is refused in the same way and
        ' Cancel follows.
        Start("@set txtSurfaceName OFFS", "@set txtOffsetAmount 2.5", "@click cmdOk", "@click OK", "@click cmdCancel")
        Assert.Equal("""CANCEL""", Lisp("(NET_OffsetSurface)"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub PrismVolumeDialogSendsTheCreateSurfaceChoice()
        ' Create Differential Surface is checked and Process Overall Parcel is not
        Start("@click cmdOK")
        ' Because the box starts checked, the returned list must not carry a nil for the
        ' create-surface choice.
        Assert.DoesNotContain("(""frmVolGridTic3dchkCreateSurf"" nil)", Lisp("(net_frmVolprism3d ""ReportFile"")"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub VolumeDialogsReadAParcelNameWithASpaceFromASpaceSeparatedSettingsFile()
        Dim settings = Path.Combine(Path.GetTempPath(), "prism-" & Guid.NewGuid().ToString("N") & ".in")
        ' The first line names the site, and the second holds a parcel name with a space followed
        ' by two values, all separated by spaces.
        File.WriteAllLines(settings, {"Lots", "Lot 1 0.5 1.0"})
        Start("@click cmdOK", "@click cmdOK")
        ' Each dialog takes one "@click cmdOK", and both must read the name as "Lot 1" with 0.5
        ' and 1.0 as its two values.
        Assert.Contains("(""frmVolGridTic3dReturnList"" ((""Lot 1"" ""0.5"" ""1.0"")))", Lisp("(net_frmVolprism3d ((""SettingsFile"" """ & settings & """)))"))
        Assert.Contains("(""frmVolGridTic3dReturnList"" ((""Lot 1"" ""0.5"" ""1.0"")))", Lisp("(net_frmVolGridTic3d ((""SettingsFile"" """ & settings & """)))"))
        host.Stop()
    End Sub

    <Fact>
    Public Sub LabelExportWritesTheColourOfTheLabelsLayer()
        ' "all" answers the export's selection prompt.
        Dim db = Start("all")
        Using tr = db.TransactionManager.StartTransaction()
            Dim layer = CType(tr.GetObject(db.Clayer, OpenMode.ForWrite), LayerTableRecord)
            ' ACI colour 30 is given to the current layer, which the test takes to be layer 0,
            ' where the label sits.
            layer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 30)
            tr.Commit()
        End Using
        Dim file = IO.Path.GetTempFileName()
        Lisp("(NET_SeldadorExportSurfaceLabels """ & file & """)")
        ' The colour must be written as its own field, ending the line.
        Assert.Contains("|LayerColor:30" & Environment.NewLine, IO.File.ReadAllText(file))
        host.Stop()
    End Sub

    <Fact>
    Public Sub ImportRenamesOnlyAWholeSurfaceName()
        Dim db = Start("all")
        Using tr = db.TransactionManager.StartTransaction()
            ' After the rename the label's surface is EG2, a name that contains "EG".
            Named(Of TinSurface)(db, "EG").Name = "EG2"
            tr.Commit()
        End Using
        Dim file = IO.Path.GetTempFileName()
        Lisp("(NET_SeldadorExportSurfaceLabels """ & file & """)")
        ' EG to FG leaves the labels of EG2 on EG2
        Lisp("(NET_SeldadorImportSurfaceLabels """ & file & """ ""SurfaceName|EG|FG"")")
        Dim made = db.AllObjects.OfType(Of SurfaceElevationLabel)().Single(Function(l) Not l.IsErased AndAlso l.Handle.Value <> &H130)
        Assert.Equal(Named(Of TinSurface)(db, "EG2").ObjectId, made.FeatureId)
        host.Stop()
    End Sub
End Class
