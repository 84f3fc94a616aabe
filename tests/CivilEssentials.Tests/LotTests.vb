' Drives the plug-in's lot, parcel, subsite, grading, feature line, 3D polyline, legend and menu
' jobs end to end against the hand-made drawing in Drawing. Each test calls Open first. Open
' writes the drawing and its support files into a new temp folder, queues the scripted input lines
' and loads the plug-in into a host that all tests share. Run then plays the queued commands, LISP
' calls, dialog actions and prompt answers, and returns the printed text. Tests check that text,
' or inspect the database through Live. Args builds LISP argument lists for forms and classes that
' are called directly.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials
Imports HostStart
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Lots and parcels, placing blocks, subsites, feature lines, 3D polylines and legends: each job run through the
''' plug-in's own forms and classes as its entry point calls them, on a hand-made drawing, with dialog actions and
''' prompt answers fed through the start program's command line.
''' </summary>
Public Class LotTests
    ''' <summary>
    ''' Shared, so the plug-in assembly is loaded into one host on the first Open of the run, and
    ''' every later test reuses it.
    ''' </summary>
    Private Shared host As Host
    ''' <summary>
    ''' Collects everything the command line prints during this test; xUnit builds a new class
    ''' instance for each test, so each test starts with an empty writer.
    ''' </summary>
    Private ReadOnly output As New StringWriter()
    ''' <summary>
    ''' Temp folder of the current test, set by Open and read by tests that look at files written
    ''' beside the drawing.
    ''' </summary>
    Private folder As String

    ''' <summary>Blocks with attributes and inserts, a site of two parcels, two surfaces, subsite outlines, point groups.</summary>
    Private Const Drawing As String =
"LayerTableRecord 100
  Name = LOTS
LayerTableRecord 101
  Name = SUBSITES
BlockTableRecord 110
  Name = ELEV
AttributeDefinition 111
  OwnerId = #110
  Tag = ELEV
  Position = 1,0,0
BlockTableRecord 120
  Name = TREE
Circle 121
  OwnerId = #120
  Radius = 2
BlockReference 130
  BlockTableRecord = #110
  Position = 100,100,50.25
  Layer = LOTS
BlockReference 140
  BlockTableRecord = #110
  Position = 150,100,51.5
  Layer = LOTS
Site 200
  Name = Subdivision
Parcel 210
  Name = Lot 1
  SiteId = #200
  Vertices = 0,0; 50,0; 50,40; 0,40
Parcel 211
  Name = Lot 2
  SiteId = #200
  Vertices = 50,0; 100,0; 100,40; 50,40
ParcelSegment 212
  SiteId = #200
  Vertices = 0,0; 25,0; 50,0; 100,0
ParcelSegment 213
  SiteId = #200
  Vertices = 50,0; 50,40
ParcelAreaLabel 214
  FeatureId = #210
TinSurface 220
  Name = EG
  Vertices = -10,-10,100; 200,-10,104; 200,100,106; -10,100,102
TinSurface 221
  Name = FG
  Vertices = -10,-10,101; 200,-10,103; 200,100,105; -10,100,103
Polyline 230
  Layer = SUBSITES
  Vertices = 0,0; 30,0; 30,20; 0,20
  Bulges = 0; 0; 0; 0
  Closed = True
Polyline 231
  Layer = SUBSITES
  Vertices = 40,0; 60,0; 60,10; 40,10
  Bulges = 0; 0; 0; 0
  Closed = True
PointGroup 240
  Name = Lots
"

    ''' <summary>The subsite label block: name, topsoil and pregrade attributes.</summary>
    Private Const SubTag As String =
"AttributeDefinition 100
  Tag = NAME
AttributeDefinition 101
  Tag = TOPSOIL
  Position = 0,-1,0
AttributeDefinition 102
  Tag = PREGRADE
  Position = 0,-2,0
"

    ''' <summary>
    ''' Lot line designer settings in the DataSet XML layout of civilessentials.xml: one template,
    ''' Standard Lot, with two rows, FL at the front of the lot and BC 5 from the previous point.
    ''' </summary>
    Private Const Templates As String =
"<NewDataSet><lotlinedesigner><SettingName>Standard Lot</SettingName><rownum>1</rownum><PointName>FL</PointName><Anchor>Front of Lot</Anchor>" &
"<Offset>0</Offset><RefType></RefType><GradeBefore>0</GradeBefore><DeltaBefore>0</DeltaBefore><GradeAfter>2</GradeAfter><DeltaAfter>0</DeltaAfter>" &
"<Orientation></Orientation><RawDescription>FL</RawDescription></lotlinedesigner><lotlinedesigner><SettingName>Standard Lot</SettingName>" &
"<rownum>2</rownum><PointName>BC</PointName><Anchor>Previous Point</Anchor><Offset>5</Offset><RefType>Previous Point</RefType>" &
"<GradeBefore>2</GradeBefore><DeltaBefore>0</DeltaBefore><GradeAfter>0</GradeAfter><DeltaAfter>0</DeltaAfter><Orientation></Orientation>" &
"<RawDescription>BC</RawDescription></lotlinedesigner></NewDataSet>"

    ''' <summary>Opens the drawing (with its support files beside it) in the plug-in's session, with the command line's next input lines.</summary>
    Private Function Open(ParamArray input As String()) As Database
        ' A new folder for each call keeps each test's drawing and support files apart; the
        ' template test reads civilessentials.xml back from this folder.
        folder = Path.Combine(Path.GetTempPath(), "lots_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "lots.dwg"), Drawing)
        File.WriteAllText(Path.Combine(folder, "subtag.dwg"), SubTag)
        ' The menu settings file starts empty; a test that needs content writes it after Open.
        File.WriteAllText(Path.Combine(folder, "menusettings.ini"), "")
        File.WriteAllText(Path.Combine(folder, "civilessentials.xml"), Templates)
        ' Output and input are set before the document is opened and the plug-in loaded, so the
        ' input queue is in place for whatever runs next.
        CommandLine.Output = output
        ' Lines are joined with line feeds; each becomes one command, LISP call, dialog action or
        ' prompt answer.
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        AcApp.DocumentManager.Open(Path.Combine(folder, "lots.dwg"))
        If host Is Nothing Then
            host = New Host()
            ' The plug-in loads after the document is open, and only when no host exists yet.
            host.Load(GetType(GT_Block).Assembly)
        End If
        ' The document just opened is the active one, so its database is the one the plug-in works
        ' on.
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>Runs the command line (commands, LISP calls, dialog actions, prompt answers) as the start program does; returns what it printed.</summary>
    Private Function Run() As String
        ' Plays every queued line. Output accumulates, so the returned text also holds anything
        ' printed earlier in the test.
        host.Run()
        Return output.ToString()
    End Function

    ''' <summary>The arguments of a LISP call, e.g. Args("(""a"" 1)") for (f ("a" 1)).</summary>
    Private Shared Function Args(text As String) As ResultBuffer
        ' Parsing "(f text)" gives a list headed by the name f; Skip(1) drops it, so only the
        ' arguments go into the ResultBuffer.
        Return Lisp.ToResultBuffer(Lisp.Parse("(f " & text & ")").Skip(1))
    End Function

    Private Shared Function Live(Of T As DBObject)(db As Database) As List(Of T)
        ' Erased objects stay in AllObjects, so they are filtered out to see only what a job left
        ' live.
        Return db.AllObjects.OfType(Of T)().Where(Function(o) Not o.IsErased).ToList()
    End Function

    <Fact>
    Public Sub ParcelSegmentOptimizerDropsTheStraightThroughVerticesOfALotLine()
        Dim db = Open()
        ' The hex handles match the drawing's record numbers: 214 is Lot 1's area label, standing
        ' for the parcel, and 212 is the lot line along y = 0 through x = 0, 25, 50 and 100.
        Dim result = ParcelSegmentOptimizer.OptimizeParcel(db.TryGetObjectId(&H214), db.TryGetObjectId(&H212), True)
        Assert.Equal("""Done.""", Lisp.Print(result))
        ' Keeps every segment except the two-vertex divider 213 at x = 50; Single fails if the old
        ' segment was left beside a new one.
        Dim frontage = Live(Of Autodesk.Civil.DatabaseServices.ParcelSegment)(db).Where(Function(g) g.Vertices.Count <> 2 OrElse g.Vertices(0).X <> 50).Single()
        ' 25 and 50 lie on the straight line from 0 to 100, so only the two ends remain.
        Assert.Equal({0.0, 100.0}, frontage.Vertices.Select(Function(v) v.X))
        ' The original segment is erased, not edited in place.
        Assert.True(db.TryGetObjectId(&H212).IsErased)
        ' Any working polyline the optimizer drew must be gone; only the two subsite outlines on
        ' SUBSITES may remain.
        Assert.Empty(Live(Of Autodesk.AutoCAD.DatabaseServices.Polyline)(db).Where(Function(p) p.Layer <> "SUBSITES"))
    End Sub

    <Fact>
    Public Sub ParcelSegmentOptimizerWantsAParcelAndALotLine()
        Dim db = Open()
        ' Site 200, passed in place of a parcel label, is refused with its message.
        Assert.Equal("""Parcel not selected.""", Lisp.Print(ParcelSegmentOptimizer.OptimizeParcel(db.TryGetObjectId(&H200), db.TryGetObjectId(&H212), True)))
        ' The label is passed twice here; the second one is no lot line, so it is refused.
        Assert.Equal("""Parcel segement not selected.""", Lisp.Print(ParcelSegmentOptimizer.OptimizeParcel(db.TryGetObjectId(&H214), db.TryGetObjectId(&H214), True)))
        ' Neither refusal touches the lot line.
        Assert.False(db.TryGetObjectId(&H212).IsErased)
    End Sub

    <Fact>
    Public Sub LotLineTemplateIsSavedUnderANewName()
        ' Opens the designer, picks Standard Lot, saves it as Corner Lot, then closes.
        Open("(CE_LotLineDesignerNew)", "@select lstSelectedTemplate 0", "@click cmdSaveAs", "@set txtTemplateName Corner Lot", "@click cmdSave", "@click cmdOk")
        Run()
        Dim saved As New DataSet
        ' Read back from the test's folder, where Open wrote the original templates.
        saved.ReadXml(Path.Combine(folder, "civilessentials.xml"))
        Dim rows = saved.Tables("lotlinedesigner").Select("SettingName = 'Corner Lot'")
        ' The copy holds both rows of Standard Lot, in their order.
        Assert.Equal({"FL", "BC"}, rows.Select(Function(r) CStr(r("PointName"))))
    End Sub

    <Fact>
    Public Sub LotLineDesignerKeepsTheOffsetsOfASettingsFileWithOtherInsertFlags()
        ' This settings file sits outside the drawing folder and uses appSettings keys for the
        ' gutter offset and the insert flags, not the template layout.
        Dim settings = Path.Combine(Path.GetTempPath(), "lotline_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(settings, "<configuration><appSettings><add key=""gutteroffset"" value=""12"" /><add key=""gutterinsert"" value=""True"" />" &
                                    "<add key=""topofcurbinsert"" value=""False"" /></appSettings></configuration>")
        ' Front and rear property offsets 20 and 100 come in from LISP. The Load button's file
        ' dialog is answered through its ComboBox#1.
        Open("(CE_LotLineDesigner ((""frontproperty"" ((""absolute"" 20.0))) (""rearproperty"" ((""absolute"" 100.0)))))",
             "@select TabControl1 1", "@click cmdLoad", "@set ComboBox#1 " & settings, "@click Open", "@click cmdExit")
        ' The gutter offset 12 from the file appears in the returned list.
        Assert.Contains("(""gutter"" ((""offset"" 12.0)", Run())
    End Sub

    <Fact>
    Public Sub BlocksOnParcelsAsksForASurfaceThenReturnsTheChosenParcels()
        ' Lot 2 is picked and OK is pressed with no surface chosen. The following message is
        ' answered with OK, EG is chosen, and OK is pressed again.
        Open("@select lstParcels 1", "@click cmdOk", "@click OK", "@select cboSurface EG", "@click cmdOk")
        ' The point number and the closest distance come in as strings.
        Using form As New frmBlocksAtLotEndpoints_Parcels With {.Arguments = Args("((""pointnumber"" ""100"") (""closestdistance"" ""0.5""))")}
            AcadApp.ShowModalDialog(form)
            ' Each item pads the site name to 25 characters before the parcel name: Subdivision
            ' has 11 characters and is followed by 14 spaces.
            Assert.Equal({"Subdivision              Lot 1", "Subdivision              Lot 2"}, form.lstParcels.Items.Cast(Of String)())
            ' Only the picked parcel is returned, together with the chosen surface.
            Assert.EndsWith("(""surface"" ""EG"") (""addelevation"" ""1"") (""parcellist"" ((""Subdivision"" ""Lot 2""))))", Lisp.Print(form.Arguments))
        End Using
    End Sub

    <Fact>
    Public Sub BlocksOnParcelsListsTheParcelsOfASiteWithANameLongerThanThePadding()
        ' The dialog is closed at once through cmCancel; only the list built on load is checked.
        Dim db = Open("@click cmCancel")
        ' A 27-character site name, longer than the 25-character column.
        CType(db.TryGetObjectId(&H200).GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Site).Name = "Subdivision North Phase Two"
        Using form As New frmBlocksAtLotEndpoints_Parcels
            AcadApp.ShowModalDialog(form)
            ' No padding is added and nothing is cut, so the name and the parcel run together.
            Assert.Equal({"Subdivision North Phase TwoLot 1", "Subdivision North Phase TwoLot 2"}, form.lstParcels.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub SubsitesAreListedWithTheirAreasAndLabelled()
        ' Picks the SUBSITES layer, loads its outlines, labels them, answers the confirmation,
        ' closes, and declines the last question.
        Dim db = Open("(ceSubsiteManager)", "@select lstLayers SUBSITES", "@click cmdSelect", "@click cmdLabel", "@click OK", "@click cmdClose", "@click No")
        Run()
        ' Ordered by X, so SUB1 belongs to outline 230 (x 0 to 30) and SUB2 to outline 231 (x 40
        ' to 60).
        Dim labels = Live(Of BlockReference)(db).Where(Function(b) b.Name = "subtag").OrderBy(Function(b) b.Position.X).ToList()
        Assert.Equal({"SUB1", "SUB2"}, labels.Select(Function(b) CType(b.AttributeCollection(0).GetObject(OpenMode.ForRead), AttributeReference).TextString))
        ' Outline 230 spans 0 to 30 by 0 to 20, so its label sits at the middle, (15, 10).
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(15, 10, 0), labels(0).Position)
        Dim outline = Live(Of Autodesk.AutoCAD.DatabaseServices.Polyline)(db).First()
        ' The second item of the outline's Subsite_Labelling XData holds the label's handle, which
        ' links the outline to its label.
        Assert.Equal(labels(0).Handle.ToString(), CStr(outline.GetXDataForApplication("Subsite_Labelling").AsArray()(1).Value))
    End Sub

    <Fact>
    Public Sub SubsiteLabelsShowTopsoilAndPregradeToTwoDecimals()
        Dim db = Open("(ceSubsiteManager)", "@select lstLayers SUBSITES", "@click cmdSelect", "@click cmdLabel", "@click OK", "@click cmdClose", "@click No")
        Run()
        Dim label = Live(Of BlockReference)(db).First(Function(b) b.Name = "subtag")
        ' Attributes 1 and 2 of subtag are TOPSOIL and PREGRADE; both are written with two
        ' decimals.
        Assert.Equal({"-0.30", "-0.65"}, {1, 2}.Select(Function(k) CType(label.AttributeCollection(k).GetObject(OpenMode.ForRead), AttributeReference).TextString))
    End Sub

    <Fact>
    Public Sub SubsiteEditorMovesNothingInAnEmptyListAndCopiesNoEmptyCell()
        ' Move down and Move up run before any layer is chosen, so the grid is empty. Then rows
        ' are loaded, the Group cell of row 0 is made current, and Copy is pressed.
        Open("(ceSubsiteManager)", "@click cmdMoveDown", "@click cmdMoveUp", "@select lstLayers SUBSITES", "@click cmdSelect", "@cell dgSubsites 0 Group", "@click cmdCopy", "@click cmdClose", "@click No")
        ' Any unhandled failure would print an error line.
        Assert.DoesNotContain("; error", Run())
    End Sub

    <Fact>
    Public Sub SubsitesNeedANumericStartCount()
        ' The non-numeric default "one" in the first defaults row makes the loaded outlines be
        ' refused.
        Open("@cell dgDefault 0 DefaultValue one", "@select lstLayers SUBSITES", "@click cmdSelect", "@click OK", "@click cmdClose")
        Using form As New frmSubsiteManager
            form.ShowDialog()
            ' Without a numeric start count, no subsite row is added.
            Assert.Equal(0, form.dgSubsites.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub GradeToolHoldsTheGradeFromTheFirstBlockToTheSecond()
        ' Picks blocks 130 and 140 by handle, holds a 3% grade, enters it and updates.
        Dim db = Open("ce_GradeTool", "130", "140", "@click rbHoldGrade", "@set txtGrade1_2 3", "@key txtGrade1_2 Enter", "@click cmdUpdate", "@click cmdClose")
        Run()
        ' 130 and 140 are 50 apart in plan: 50.25 + 0.03 × 50 = 51.75.
        Assert.Equal(51.75, CType(db.TryGetObjectId(&H140).GetObject(OpenMode.ForRead), BlockReference).Position.Z, 6)
    End Sub

    <Fact>
    Public Sub PlaceBlockRoundsTheGradesToTheSlopeRoundingItIsGiven()
        Open()
        Using form As New frmPlaceBlock
            ' SlopeRounding 1 means one decimal place.
            form.SetInitialValues(Args("((""SlopeRounding"" 1) (""GT:Block_1_2_Grade"" 2.345))"))
            ' 2.345 shown to one decimal.
            Assert.Equal("2.3", form.txtGrade1_2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlaceBlockWaitsForANumberInAnElevationBox()
        ' Block 1 sits at 100 with a delta of 1. "x" is entered first, then 101.
        Open("(net_frmPlaceBlock ((""GT:Block_1_Elevation"" 100.0) (""GT:Block_1_2_Delta"" 1.0) (""GT:GradeOption"" ""Hold Grade"")))",
             "@set txtElev1 x", "@key txtElev1 Enter", "@set txtElev1 101", "@key txtElev1 Enter", "@close ok")
        Dim out = Run()
        Assert.DoesNotContain("; error:", out)
        ' Once 101 is accepted, block 2 follows the delta: 101 + 1 = 102.
        Assert.Contains("(""GT:Block_2_Elevation"" 102.0)", out)
    End Sub

    <Fact>
    Public Sub GradeToolDialogWaitsForANumberInAnElevationBox()
        ' The same input, for the grade tool dialog; @show prints the values of its controls.
        Open("(net_frmGradeTool ((""GT:Block_1_Elevation"" 100.0) (""GT:Block_1_2_Delta"" 1.0) (""GT:GradeOption"" ""Hold Grade"")))",
             "@set txtElev1 x", "@key txtElev1 Enter", "@set txtElev1 101", "@key txtElev1 Enter", "@show", "@click cmdClose")
        Dim out = Run()
        Assert.DoesNotContain("; error:", out)
        ' The second elevation box is worked out again as 101 + 1.
        Assert.Contains("txtElev2 (TextBox): ""102""", out)
    End Sub

    <Fact>
    Public Sub GradeToolDialogClosesOnceItsBoxesHoldNumbers()
        ' Close with an empty first elevation keeps the dialog open; after 100 is entered, Close
        ' shuts it.
        Open("(net_frmGradeTool ((""GT:Block_1_Elevation"" 100.0) (""GT:Block_1_2_Delta"" 1.0)))",
             "@set txtElev1", "@click cmdClose", "@set txtElev1 100", "@click cmdClose")
        Dim out = Run()
        Assert.DoesNotContain("; error:", out)
        ' No grade tool dialog remains visible.
        Assert.DoesNotContain(Windows.Forms.Application.OpenForms.OfType(Of frmGradeTool)(), Function(f) f.Visible)
    End Sub

    <Fact>
    Public Sub GradeToolDialogWaitsForANumberBeforeTakingAnotherGradingOption()
        ' Switching the grading option while txtElev1 is empty must not fail; once 100 is entered,
        ' Interpolate can be chosen.
        Open("(net_frmGradeTool ((""GT:Block_1_Elevation"" 100.0) (""GT:Block_1_2_Delta"" 1.0) (""GT:Block_1_2_Distance"" 50.0) (""GT:GradeOption"" ""Hold Grade"")))",
             "@set txtElev1", "@click rbInterpolate", "@click rbHoldElevation", "@set txtElev1 100", "@click rbInterpolate", "@show", "@click cmdClose")
        Dim out = Run()
        Assert.DoesNotContain("; error:", out)
        ' with numbers in the boxes the third point is shown
        Assert.Contains("txtElev3 (TextBox): ", out)
    End Sub

    <Fact>
    Public Sub GradeToolOpensNothingWhenTheSecondPickIsCancelled()
        ' The first pick takes 130; the second pick is cancelled.
        Dim db = Open("ce_GradeTool", "130", "*cancel*")
        ' Counted before Run, so only forms that the run opens change the count.
        Dim before = Windows.Forms.Application.OpenForms.OfType(Of frmGradeToolModeless)().Count()
        Run()
        Assert.Equal(before, Windows.Forms.Application.OpenForms.OfType(Of frmGradeToolModeless)().Count())
        ' Block 140 keeps its elevation of 51.5.
        Assert.Equal(51.5, CType(db.TryGetObjectId(&H140).GetObject(OpenMode.ForRead), BlockReference).Position.Z, 6)
    End Sub

    <Fact>
    Public Sub GradeToolRefusesAPickedPointBlock()
        Dim db = Open("ce_GradeTool", "130", "*cancel*")
        Using tr = db.TransactionManager.StartTransaction()
            ' Renames ELEV, the definition of blocks 130 and 140, and commits the change before
            ' Run, so the pick sees the new name.
            CType(tr.GetObject(db.TryGetObjectId(&H110), OpenMode.ForWrite), BlockTableRecord).Name = "POINT"
            tr.Commit()
        End Using
        ' The message is printed on the command line.
        Assert.Contains("Block must be a point block.", Run())
    End Sub

    <Fact>
    Public Sub FeatureLinesByDeltaRefuseTheSameSurfaceTwice()
        ' EG is chosen for both surfaces and refused with a message; then the second surface
        ' becomes FG.
        Open("@select lstSurfs EG", "@select lstSurfs2 EG", "@click cmdOk", "@click OK", "@select lstSurfs2 FG", "@click cmdOk")
        Using form As New frmEditFeatureLinesByDelta
            AcadApp.ShowModalDialog(form)
            Dim result = Lisp.Print(form.Arguments)
            Assert.Contains("(""returncode"" ""OK"")", result)
            ' The first list gives surface, the second gives surfaceforfrontpl.
            Assert.Contains("(""surface"" ""EG"") (""surfaceforfrontpl"" ""FG"")", result)
        End Using
    End Sub

    <Fact>
    Public Sub FeatureLinesByDeltaLoadTheChosenSettingsFileOfAnotherExtension()
        Dim settings = Path.Combine(Path.GetTempPath(), "islands_" & Guid.NewGuid().ToString("N") & ".txt")
        ' A .txt file holding an INI-style parkingisland section.
        File.WriteAllText(settings, "[parkingisland]" & vbLf & "gutter_offset=1.5" & vbLf)
        Open("@click cmdLoad", "@set ComboBox#1 " & settings, "@click Open", "@click cmdCancel")
        Using form As New frmEditFeatureLinesByDelta
            AcadApp.ShowModalDialog(form)
            ' After Cancel, the gutter offset from the file is still in its box.
            Assert.Equal("1.5", form.txtGutterOffset.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CalcAreaWantsAnExistingHydraflowFileWhenItIsToBeUpdated()
        ' Update Hydraflow is checked without a file, so OK is refused with a message; the box is
        ' then cleared and OK is accepted.
        Open("@check chkUpdateHydraFlow on", "@click cmdOk", "@click OK", "@check chkUpdateHydraFlow off", "@click cmdOk")
        Using form As New frmCalcArea With {.qGL_Data = Args("((""frmCalcArea_Starting_Area_Number"" 5))").AsArray()}
            AcadApp.ShowModalDialog(form)
            ' The starting area number 5 comes back as a real.
            Assert.StartsWith("((""frmCalcArea_Starting_Area_Number"" 5.0)", Lisp.Print(form.qGL_RetVal))
        End Using
    End Sub

    <Fact>
    Public Sub MultiplePolylineRowsAreMirroredAndReturnedOnOk()
        Dim rows = String.Join(" ", Enumerable.Repeat("0 """" """" """" 0", 4)) ' four rows of use, offset, elevation, layer, block at end
        ' Checks L1 with offset -12 and elevation 0.5, mirrors it to R1, and changes R1's
        ' elevation to 0.75 before OK; Yes answers the closing question.
        Open("(NET_frm3dPline 0 " & rows & " 1 ""0"" ""0"" ""CL"" " & rows & ")", "@check chkL1 on", "@set txtL1O -12", "@set txtL1E 0.5", "@click cmdMirror",
             "@set txtR1E 0.75", "@click cmdOk", "@click Yes")
        ' The left rows print from L4 to L1, then the centre row, then R1 onward: L1 and R1 share
        ' the offset -12 but keep the elevations 0.5 and 0.75.
        Assert.Contains("(1 nil """" """" """" nil nil """" """" """" nil nil """" """" """" nil T ""-12"" ""0.5"" """" nil T ""0"" ""0"" ""CL"" T ""-12"" ""0.75"" """" nil", Run())
    End Sub

    <Fact>
    Public Sub MultiplePolylineOkClosesWithoutAskingToDiscardTheChanges()
        Dim rows = String.Join(" ", Enumerable.Repeat("0 """" """" """" 0", 4))
        ' @forms lists the open forms after OK, so a discard confirmation would show up in the
        ' output.
        Open("(NET_frm3dPline 0 " & rows & " 1 ""0"" ""0"" ""CL"" " & rows & ")", "@click cmdOk", "@forms", "@click Yes")
        Assert.DoesNotContain("Civil Essentials - Confirm", Run())
    End Sub

    <Fact>
    Public Sub BlockLegendTabulatesEveryBlockDefinition()
        ' The legend command takes its insertion point from the answer 200,200.
        Dim db = Open("BlockLegendManual", "200,200")
        Run()
        Dim legend = Live(Of Table)(db).Single()
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(200, 200, 0), legend.Position)
        ' Row 0 holds the header in column 0. The other rows hold a block name in column 1, one
        ' row for each definition.
        Assert.Equal({"Symbol", "ELEV", "TREE"}, Enumerable.Range(0, legend.NumRows).Select(Function(r) legend.Cells(r, If(r = 0, 0, 1)).Contents(0).TextString))
        ' Column 0 of a data row shows the block itself.
        Assert.Equal("ELEV", CType(legend.Cells(1, 0).Contents(0).BlockTableRecordId.GetObject(OpenMode.ForRead), BlockTableRecord).Name)
    End Sub

    <Fact>
    Public Sub BlockLegendFromListKeepsTheNamedBlocksAndTheGivenSizes()
        Dim db = Open()
        ' The arguments are block names, two numbers, column widths 5 and 20, text height 1, and
        ' the two header texts. The unknown name "nosuch" gets no row.
        Dim result = New BlockLegend().BlockLegend_Core(Args("(""ELEV"" ""nosuch"") 400 200 5.0 20.0 1.0 ""Sym"" ""Desc"""))
        Assert.Equal("""ProbableSuccess""", Lisp.Print(result))
        Dim legend = Live(Of Table)(db).Single()
        ' The header plus ELEV: 2 rows.
        Assert.Equal(2, legend.NumRows)
        Assert.Equal({5.0, 20.0}, {legend.Columns(0).Width, legend.Columns(1).Width})
        Assert.Equal(1.0, legend.Rows(1).TextHeight)
        Assert.Equal({"Sym", "Desc", "ELEV"}, {legend.Cells(0, 0).Contents(0).TextString, legend.Cells(0, 1).Contents(0).TextString, legend.Cells(1, 1).Contents(0).TextString})
    End Sub

    <Fact>
    Public Sub BlockLegendWithoutAnInsertionPointAddsNoTable()
        Dim db = Open("*cancel*")
        ' The insertion prompt is cancelled, so the job returns its error text and adds no table.
        Assert.Equal("""Error Getting Insert Point""", Lisp.Print(New BlockLegend().BlockLegend_Core(Args("(""ELEV"")"))))
        Assert.Empty(Live(Of Table)(db))
    End Sub

    <Fact>
    Public Sub MenuSettingsDialogOpensOnAToolSetWithoutTools()
        ' Input for the dialog opened below: select the second category, print the controls, then
        ' cancel.
        Open("@select lstCategory 1", "@show", "@close cancel")
        Dim ini = Path.Combine(folder, "menusettings.ini")
        ' Written after Open. Empty is a category with no tools; Roads holds Curb, which has
        ' Height 0.15.
        File.WriteAllText(ini, String.Join(vbCrLf, "[orginization]", "categories=Empty,Roads", "Empty=", "Roads=Curb", "Curb=Height", "[Curb]", "Height=0.15"))
        ' Backslashes are doubled so the path survives as a LISP string.
        Assert.Equal("T", Lisp.Print(host.CallLisp("(NET_frmMenuSettings """ & ini.Replace("\", "\\") & """)")))
        ' The grid shows Curb's one setting, taken from Roads, the second category.
        Assert.Contains("DataGridView1 (DataGridView): 1 rows: Height;0.15", output.ToString())
    End Sub

    ''' <summary>After a dialog that fails in its Load (frmInput without its gutter flag), the next dialogs still open and take their lines.</summary>
    <Fact>
    Public Sub ListPickHandsBackThePickedTextOrNil()
        ' frmInput without isGutter fails in its Load. Two list picks follow: the first is
        ' answered with Lot 2, the second is cancelled.
        Open("(net_frmInput ((""qGL_FileIn"" """")))", "(net_frmLPick ""Lot 1"" ""Lot 2"")", "@select lstItems 1", "@click cmdOK", "(net_frmLPick ""Lot 1"")", "@click cmdCancel")
        Dim printed = Run().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Drops echo lines that start with (, @ or ;, and the loading messages, leaving one
        ' printed result for each call.
        Assert.Equal({"nil", """Lot 2""", "nil"}, printed.Where(Function(l) "(@;".IndexOf(l(0)) < 0 AndAlso Not l.StartsWith("Loaded") AndAlso Not l.StartsWith("Object name")))
    End Sub

    <Fact>
    Public Sub GradeToolHoldsTheGradeWithAReferenceLinePicked()
        ' Like the plain grade hold, but outline 230 is picked as the reference line; the result
        ' must still be 51.75.
        Dim db = Open("ce_GradeTool", "130", "140", "@click rbDistanceEntity", "230", "@click rbHoldGrade", "@set txtGrade1_2 3", "@key txtGrade1_2 Enter", "@click cmdUpdate", "@click cmdClose")
        Run()
        Assert.Equal(51.75, CType(db.TryGetObjectId(&H140).GetObject(OpenMode.ForRead), BlockReference).Position.Z, 6)
    End Sub

    <Fact>
    Public Sub LotPointsDialogAsksAgainForAStartNumberThatIsNoNumber()
        ' abc is refused and the message closed; then 120 is accepted.
        Open("(CE_frmLotPT_DCL ((""ptnumber"" 100) (""search_window"" 5.0)))", "@set txtStart abc", "@click cmdOk", "@close ok", "@set txtStart 120", "@click cmdOk")
        ' The new start number comes back as a real; the search window is unchanged.
        Assert.Contains("(""ptnumber"" 120.0) (""search_window"" 5.0)", Run())
    End Sub

    <Fact>
    Public Sub LddLotPointsDialogAsksAgainForAnEmptyDistance()
        Open("(CE_frmLotPT_DCL_ldd ((""ptnumber"" 100) (""search_window"" 5.0)))", "@set txtDistance", "@click cmdOk", "@close ok", "@set txtDistance 7", "@click cmdOk")
        ' The empty distance is refused; 7 then becomes the search window.
        Assert.Contains("(""ptnumber"" 100.0) (""search_window"" 7.0)", Run())
    End Sub

    <Fact>
    Public Sub PointsOnFeatureLinesDialogAsksAgainForAnIntervalOrToleranceThatIsNoNumber()
        ' Two calls: Interval with abc and then 5, and Select COGO with tolerance abc and then
        ' 0.5.
        Open("(CE_frmPlacePointsOnFeatureLines nil)", "@click rbInterval", "@set txtInterval abc", "@click cmdOk", "@close ok", "@set txtInterval 5", "@click cmdOk",
             "(CE_frmPlacePointsOnFeatureLines nil)", "@click rbSelectCogo", "@set txtTolerance abc", "@click cmdOk", "@close ok", "@set txtTolerance 0.5", "@click cmdOk")
        Dim result = Run()
        Assert.Contains("(""method"" ""interval"") (""interval"" 5.0)", result)
        Assert.Contains("(""method"" ""cogo"") (""tolerance"" 0.5)", result)
    End Sub

    <Fact>
    Public Sub LotLineRowLeavesAValueItWasNotGivenEmpty()
        ' Row 2 passes only its setback.
        Open("(CE_LotLine ((""1"" ((""setback"" ""10"") (""redos"" ""5"") (""redlabel"" T))) (""2"" ((""setback"" ""20"")))))", "@click cmdOk")
        ' Values that row 2 did not pass come back nil, not copied from row 1.
        Assert.Contains("(""2"" ((""setback"" ""20"") (""redos"" nil) (""redwidth"" nil) (""redlabel"" nil)", Run())
    End Sub

    <Fact>
    Public Sub StationOffsetDialogKeepsTheCommentPassedIn()
        Open("(net_frmStationOffset ((""dist"" ""10"") (""txtcomment"" ""CURB"")))", "@click cmdOk")
        ' The one printed list that starts with dist.
        Dim result = Run().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Single(Function(l) l.StartsWith("((""dist"""))
        Assert.Contains("(""txtcomment"" ""CURB"")", result)
    End Sub

    <Fact>
    Public Sub ParkingIslandsKeepTheSurfaceAndLayerPassedIn()
        Open("(CE_ParkingIslands ((""surface"" ""FG"") (""gutterlayer"" ""LOTS"")))", "@click cmdOk")
        ' The one printed list that starts with returncode.
        Dim result = Run().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Single(Function(l) l.StartsWith("((""returncode"""))
        Assert.Contains("(""gutterlayer"" ""LOTS"")", result)
        Assert.Contains("(""surface"" ""FG"")", result)
    End Sub

    <Fact>
    Public Sub OffsetPolylineDialogHandsBackOneBlockAtEndFlagForEachRow()
        ' Input for the dialog: check R1 and its block-at-end box, then OK.
        Open("@check chkR1 on", "@check chkR1B on", "@click cmdOK")
        ' qGL_FileIn and qGL_FileOut come without values, with isGutter 1.
        Dim result As String = Lisp.Print(host.CallLisp("(net_frmInput ((""qGL_FileIn"" ) (qGL_FileOut ) (""isGutter"" 1)))"))
        ' L4 L3 L2 L1, the centre row (no block), R1 R2 R3 R4
        Assert.EndsWith("(""BlockAtEnd"" 0.0 0.0 0.0 0.0 nil 1.0 0.0 0.0 0.0))", result)
    End Sub

    <Fact>
    Public Sub OffsetPolylineDialogMirrorsARestoredLayerToTheRightRow()
        Open("@click cmdMirror", "@click cmdOK")
        ' A saved default list. After its first two items come nine rows of offset, elevation and
        ' layer; the fourth row, L1, holds 5, 1, LOTS. Then come nine flags and a final item.
        Dim saved = "(""pelriren_3d_pl_default_more"" ""a"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 5.0 1.0 ""LOTS"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 0.0 0.0 ""X"" 0 0 0 0 0 0 0 0 0 ""z"")"
        Dim result As String = Lisp.Print(host.CallLisp("(net_frmInput ((""qGL_FileIn"" """") (""qGL_FileOut"" """") (""isGutter"" 0) " & saved & "))"))
        ' L1, the centre row, then R1 with the mirrored layer
        Assert.Contains("""5.000"" ""1.000"" ""LOTS"" ""0.000"" ""0.000"" ""0"" ""5.000"" ""1.000"" ""LOTS""", result)
    End Sub
End Class
