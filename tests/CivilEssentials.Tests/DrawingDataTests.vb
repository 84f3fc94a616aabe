' Tests for the plug-in's drawing data commands and forms, run against drawings written as plain
' text. Most tests write the drawings they need into a temporary folder, open one, and queue
' command-line picks or schedule a dialog handler. They then call the command and check the
' database, the form's text or the printed LISP result. Dialog tests register OnDialog before the
' blocking call, because its timer only ticks while that call pumps messages. LISP-level tests
' share one host that is created on first use, and the Excel tests build a fresh workbook through
' interop each time.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports CivilEssentials
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Drawing data and utilities: map object data, xrefs and data shortcuts, styles, xdata, the Excel bridge, selection
''' sets. Hand-made drawings are written to a folder of their own and opened as the active document.
''' </summary>
Public Class DrawingDataTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own GUID-named folder and
    ''' drawings from different tests never overwrite one another.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "drawingdata_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>
    ''' Each drawing is written line by line. A line such as "LayerTableRecord 101" starts an object
    ''' with a hexadecimal handle, indented lines set its properties, and "#100" refers to another
    ''' object by its handle.
    ''' </summary>
    Private Function Drawing(name As String, ParamArray lines() As String) As String
        Dim file = Path.Combine(folder, name)
        System.IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>
    ''' Open writes the file first, so a test can open a drawing that refers to files it wrote just
    ''' before, such as an xref or an attached drawing.
    ''' </summary>
    Private Function Open(name As String, ParamArray lines() As String) As Database
        Return AcApp.DocumentManager.Open(Drawing(name, lines)).Database
    End Function

    ''' <summary>Acts on the dialog of type T once it shows (from a timer of the thread that opens it).</summary>
    Private Shared Sub OnDialog(Of T As Form)(act As Action(Of T), Optional name As String = Nothing)
        ' This is the Windows Forms timer, so Tick runs on the thread that shows the dialog,
        ' inside the modal message loop. The timer polls every 50 ms until a matching form
        ' appears.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Only visible forms count, and when a name is given it must also
                                ' match. This lets a generic Form filter pick out the "HostDialog"
                                ' among other open forms.
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (name Is Nothing OrElse x.Name = name))
                                If f Is Nothing Then Return
                                ' Stopping the timer before acting makes the action run once, even
                                ' if the action closes the form or opens further dialogs.
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>The arguments of a LISP call written as the start program reads them, e.g. ("A" (1 2)).</summary>
    Private Shared Function Args(text As String) As ResultBuffer
        ' The text is parsed into LISP values and then converted, so nested lists like ("A" (1 2))
        ' become nested list groups in the buffer.
        Return HostStart.Lisp.ToResultBuffer(HostStart.Lisp.Parse(text))
    End Function

    Private Shared Function Layer(db As Database, name As String) As LayerTableRecord
        Using tr = db.TransactionManager.StartTransaction()
            ' The layer is looked up by its full name, including any "Site|" xref prefix.
            Return CType(tr.GetObject(CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)(name), OpenMode.ForRead), LayerTableRecord)
        End Using
    End Function

    ' The xref Site (site.dwg) has C-ROAD blue and dashed, C-WALK green; the host's copies differ in C-ROAD's colour.
    Private Sub SiteDrawings()
        ' site.dwg is never opened directly. It is read as the xref target of host.dwg and as one
        ' of the folder's drawings. Its surface EG is a reference object, so it counts as a data
        ' shortcut.
        Drawing("site.dwg", "LinetypeTableRecord 100", "  Name = DASHED",
                "LayerTableRecord 101", "  Name = C-ROAD", "  Color = 5", "  LinetypeObjectId = #100",
                "LayerTableRecord 102", "  Name = C-WALK", "  Color = 3", "  LinetypeObjectId = #100",
                "TinSurface 103", "  Name = EG", "  IsReferenceObject = True")
    End Sub
    Private Function HostDrawing() As Database
        SiteDrawings()
        ' Both host layers share the dashed linetype. Only C-ROAD's colour differs from the xref:
        ' 1 here against 5 in site.dwg. The "Old" block points at gone.dwg, which is never
        ' written. The Tree block has no path, so it is not an xref. Only Main and its profile are
        ' reference objects; Local is not.
        Return Open("host.dwg", "LinetypeTableRecord 100", "  Name = Site|DASHED",
                    "LayerTableRecord 101", "  Name = Site|C-ROAD", "  Color = 1", "  LinetypeObjectId = #100",
                    "LayerTableRecord 102", "  Name = Site|C-WALK", "  Color = 3", "  LinetypeObjectId = #100",
                    "BlockTableRecord 103", "  Name = Site", "  PathName = site.dwg",
                    "BlockReference 104", "  BlockTableRecord = #103",
                    "BlockTableRecord 105", "  Name = Old", "  PathName = gone.dwg",
                    "BlockTableRecord 106", "  Name = Tree",
                    "BlockReference 107", "  BlockTableRecord = #106",
                    "Alignment 108", "  Name = Main", "  IsReferenceObject = True",
                    "Profile 109", "  Name = Main FG", "  AlignmentId = #108", "  IsReferenceObject = True",
                    "Alignment 10A", "  Name = Local")
    End Function

    <Fact>
    Public Sub FolderListsEachDrawingsXrefsAndDataShortcuts()
        HostDrawing()
        ' Results are sorted by name so host.dwg comes first whatever order the folder is read in.
        Dim result = FolderDrawingReferences.GetDrawingXrefsAndDataShortcuts(folder).OrderBy(Function(d) d.DWGName).ToList()
        ' The resolved xref is listed with its full folder path, while the unresolved gone.dwg
        ' keeps its bare stored path. Local is absent from the DS list because it is not a
        ' reference object.
        Assert.Equal("(host.dwg XREF: " & Path.Combine(folder, "site.dwg") & ",gone.dwg, DS: Alignment: Main Profile: Main FG)", result(0).ToString())
        Assert.Equal("(site.dwg XREF: , DS: Surface: EG)", result(1).ToString())
    End Sub

    <Fact>
    Public Sub FolderListWithAnUnreadableDrawingGivesTheErrorNotAnEmptyList()
        HostDrawing()
        ' A file of plain text with a drawing extension makes the folder scan fail partway
        ' through.
        Drawing("bad.dwg", "not a drawing")
        ' The folder path is passed as the single LISP string argument. The error comes back as
        ' the one item of the returned list.
        Dim result = CivilEssentialsEntryPoint.CET_FolderXrefAndDataShortcutList(Args("(""" & folder & """)")).AsArray()
        Assert.StartsWith("Error Reading Drawing References. ", CStr(result.Single().Value))
    End Sub

    <Fact>
    Public Sub XrefLayerDialogListsMismatchedColoursAndResetTakesTheXrefs()
        Dim db = HostDrawing()
        Dim listed As String = Nothing
        ' The handler must be registered before CompareXREFLayers, which blocks until the dialog
        ' closes.
        OnDialog(Of frmXREFLayers)(Sub(f)
                                       Dim lv = CType(f.Controls.Find("ListViewLayers", True)(0), ListView)
                                       ' Each row is flattened to its sub-item texts joined by
                                       ' ";", and rows are joined by "|". The whole result here is
                                       ' "C-ROAD;1;5": the name without prefix, then the host
                                       ' colour, then the xref colour.
                                       listed = String.Join("|", lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(";", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
                                       lv.Items(0).Selected = True
                                       CType(f.Controls.Find("ButtonReset", True)(0), Button).PerformClick()
                                       ' The row count is read after Reset, so "after 0" shows
                                       ' that the reset row was removed from the list.
                                       listed &= " after " & lv.Items.Count
                                       f.Close()
                                   End Sub)
        Assert.Equal("success", XREFLayer.CompareXREFLayers("help"))
        ' C-WALK is absent because its colour is 3 in both drawings.
        Assert.Equal("C-ROAD;1;5 after 0", listed)
        ' Reset copies the xref's colour 5 onto the host's layer.
        Assert.Equal(5, Layer(db, "Site|C-ROAD").Color.ColorIndex)
    End Sub

    <Fact>
    Public Sub XrefViewportColourRecoloursTheDependentLayersOfThePickedXrefOnly()
        Dim db = HostDrawing()
        ' The queued picks are the handles of the Site xref reference and of the non-xref Tree
        ' reference.
        StandIn.CommandLine.SetInput(New StringReader("104 107" & vbLf))
        OnDialog(Of Form)(Sub(f)
                              ' The colour is entered as text in "rgb r,g,b" form. A true colour
                              ' reports its ColorName as the bare "10,20,30".
                              f.Controls("txtColor").Text = "rgb 10,20,30"
                              CType(f.Controls("OK"), Button).PerformClick()
                          End Sub, "HostDialog")
        Assert.Equal("success", XREFLayer.ChangeXREFVPLayerColor())
        ' Every Site| layer takes the colour, whether or not its colour differed from the xref.
        Assert.Equal("10,20,30", Layer(db, "Site|C-WALK").Color.ColorName)
        Assert.Equal("10,20,30", Layer(db, "Site|C-ROAD").Color.ColorName)
    End Sub

    <Fact>
    Public Sub XrefViewportColourInALayoutViewportOverridesThatViewportOnly()
        Dim db = HostDrawing()
        Using tr = db.TransactionManager.StartTransaction()
            Dim ps = CType(tr.GetObject(db.PaperSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Paper space gets two viewports numbered 1 and 2 so that an override on one can be
            ' told apart from the other.
            ps.AppendEntity(New Viewport With {.Number = 1})
            ps.AppendEntity(New Viewport With {.Number = 2})
            tr.Commit()
        End Using
        ' TileMode is switched off and CVPORT is set to 2 so that viewport 2 is current when the
        ' command runs.
        db.TileMode = False
        AcApp.SetSystemVariable("CVPORT", 2)
        Try
            StandIn.CommandLine.SetInput(New StringReader("104" & vbLf))
            OnDialog(Of Form)(Sub(f)
                                  f.Controls("txtColor").Text = "2"
                                  CType(f.Controls("OK"), Button).PerformClick()
                              End Sub, "HostDialog")
            Assert.Equal("success", XREFLayer.ChangeXREFVPLayerColor())
            Dim road = Layer(db, "Site|C-ROAD")
            ' Inside a layout viewport, the layer's own colour stays at 1.
            Assert.Equal(1, road.Color.ColorIndex)
            road.UpgradeOpen()
            Assert.Equal(2, road.GetViewportOverrides(db.LayoutViewport(2)).Color.ColorIndex)
            ' Viewport 1 has no override set, so it reports the layer's own colour 1.
            Assert.Equal(1, road.GetViewportOverrides(db.LayoutViewport(1)).Color.ColorIndex)
        Finally
            ' CVPORT is restored even on failure, because tests run one after another on the same
            ' application.
            AcApp.SetSystemVariable("CVPORT", 1)
        End Try
    End Sub

    Private Function MappingDrawing() As FieldMappingToOBD
        ' base.dwg holds a table, ROADS, that only reaches od.dwg through the attached drawing.
        Drawing("base.dwg", "Autodesk.Gis.Map.ObjectData.Table 100", "  Name = ROADS", "  Fields = WIDTH")
        Open("od.dwg", "Autodesk.Gis.Map.ObjectData.Table 100", "  Name = PIPES", "  Fields = DIA;MATERIAL", "Autodesk.Gis.Map.ObjectData.Table 101", "  Name = PARCELS", "  Fields = OWNER",
             "AttachedDrawing 102", "  Path = base.dwg")
        ' The argument has three parts: the table name PIPES, pairs of (label field) for the known
        ' mappings, and the full list of labels to offer, where Length has no mapping yet.
        Return New FieldMappingToOBD(Args("((""PIPES"" ((""Diameter"" ""DIA"") (""Material"" ""MATERIAL"")) (""Diameter"" ""Material"" ""Length"")))").AsArray.ToList)
    End Function

    <Fact>
    Public Sub FieldMappingDialogOffersTheDrawingsOwnTablesAndReturnsTheMapping()
        Dim mapping = MappingDrawing()
        Dim frm As New frmFieldMappingToOBD(mapping)
        Dim grid As String = Nothing
        OnDialog(Of frmFieldMappingToOBD)(Sub(f)
                                              Dim g = f.DataGridViewObjectDataFields
                                              grid = f.ComboBoxObjectData.Text & ": " & String.Join("|", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
                                              ' Row 2 is Length, the one label left unmapped. It
                                              ' is given DIA, which is also used by Diameter.
                                              g.Rows(2).Cells(1).Value = "DIA"
                                              f.cmdOk.PerformClick()
                                          End Sub)
        Assert.Equal(DialogResult.OK, frm.ShowDialog())
        ' Only the open drawing's own tables are offered. ROADS from the attached base.dwg is left
        ' out.
        Assert.Equal({"PIPES", "PARCELS"}, mapping.ObjectDataInDrawing.Keys.ToArray())
        ' The field list of a table starts with an empty entry, which is the choice of no field.
        Assert.Equal({"", "DIA", "MATERIAL"}, mapping.ObjectDataInDrawing("PIPES").ToArray())
        ' The grid starts from the given mapping, with the unmapped label left blank.
        Assert.Equal("PIPES: Diameter=DIA|Material=MATERIAL|Length=", grid)
        Assert.Equal("PIPES", frm.NewMappedValues.DefaultObjectDataTableName)
        Assert.Equal("DIA", frm.NewMappedValues.GetMappingValue("Length"))
    End Sub

    <Fact>
    Public Sub FieldMappingRefusesADrawingWithoutTablesOfItsOwn()
        Drawing("base.dwg", "Autodesk.Gis.Map.ObjectData.Table 100", "  Name = ROADS", "  Fields = WIDTH")
        ' od.dwg has no tables of its own, only the attached one with ROADS. Naming ROADS in the
        ' mapping does not stop the constructor from throwing.
        Open("od.dwg", "AttachedDrawing 100", "  Path = base.dwg")
        Dim ex = Assert.Throws(Of ArgumentException)(Function() New FieldMappingToOBD(Args("((""ROADS"" ((""Width"" ""WIDTH"")) (""Width"")))").AsArray.ToList))
        Assert.Equal("No Object Data Tables in Drawing", ex.Message)
    End Sub

    <Fact>
    Public Sub EditUtilTableDialogStartsFromTheGivenValuesAndReturnsThemKeyed()
        Dim frm As New frmEditUtilTable
        ' Each pair holds a control name and a value. A name ending in "Visible" with T sets the
        ' visibility of the matching control instead of its value.
        frm.qGL_Data = Args("(((""txtDescription"" ""Water main"") (""txtWidth"" 2.5) (""lblMultiVisible"" T)))").AsArray
        Dim shown As String = Nothing
        OnDialog(Of frmEditUtilTable)(Sub(f)
                                          shown = f.txtDescription.Text & ";" & f.txtWidth.Value & ";" & f.lblMulti.Visible
                                          f.txtRadii.Value = 4
                                          f.cmdOK.PerformClick()
                                      End Sub)
        frm.ShowDialog()
        Assert.Equal("Water main;2.5;True", shown)
        ' The result starts with the return marker, then holds the data of the edited controls
        ' keyed by name. txtRadii was set to the integer 4 and prints as the real 4.0. The
        ' visibility flag is not returned.
        Assert.Equal("((""frmEditUtilTable_var_Return"" ""OK"") (""txtDescription"" ""Water main"") (""txtWidth"" 2.5) (""txtRadii"" 4.0))", HostStart.Lisp.Print(frm.qGL_RetVal))
    End Sub

    <Fact>
    Public Sub TestGraphFormRedrawsAtTheTypedExaggeration()
        Dim frm As New z_TestFrm4_UC
        Dim result As String = Nothing
        OnDialog(Of z_TestFrm4_UC)(Sub(f)
                                       f.Button1.PerformClick()
                                       ' With Button1 clicked before it, the typed value becomes
                                       ' the exaggeration once Button2 is clicked.
                                       f.TextBox3.Text = "2.5"
                                       f.Button2.PerformClick()
                                       Dim c = f.Controls.OfType(Of frmUC_DrawRect).Single()
                                       ' The value is formatted with the invariant culture so the
                                       ' decimal point does not depend on the machine's settings.
                                       result = c.VerticalExaggeration.ToString(Globalization.CultureInfo.InvariantCulture)
                                       f.Close()
                                   End Sub)
        frm.ShowDialog()
        Assert.Equal("2.5", result)
    End Sub

    <Fact>
    Public Sub TestGraphFormKeepsItsExaggerationForAnEmptyBox()
        Dim frm As New z_TestFrm4_UC
        Dim result As String = Nothing
        OnDialog(Of z_TestFrm4_UC)(Sub(f)
                                       f.Button2.PerformClick()
                                       result = f.Controls.OfType(Of frmUC_DrawRect).Single().VerticalExaggeration.ToString(Globalization.CultureInfo.InvariantCulture)
                                       f.Close()
                                   End Sub)
        frm.ShowDialog()
        ' With the box left empty, clicking Button2 leaves the exaggeration at its starting value
        ' of 1.
        Assert.Equal("1", result)
    End Sub

    <Fact>
    Public Sub GraphControlTakesItsDefaultColourForAColourGivenAsNumber()
        Dim c As New frmUC_DrawRect
        Dim pts = {New System.Drawing.PointF(0, 0), New System.Drawing.PointF(10, 5)}
        ' The colour is passed as an ARGB integer rather than a Color.
        c.AddLine(pts, System.Drawing.Color.Red.ToArgb(), Nothing, Nothing, Nothing)
        ' Line ids count up from 0, so the second add returns 1 only if the first call, with its
        ' numeric colour, was accepted and took id 0.
        Assert.Equal(1, c.AddLine(pts))
    End Sub

    ''' <summary>The rows of the painted graph control that hold its line colour.</summary>
    Private Shared Function LineRows(c As frmUC_DrawRect) As List(Of Integer)
        Dim rows As New List(Of Integer)
        ' The control is painted into a bitmap of its screen size, Wscr by Hscr.
        Using bmp As New System.Drawing.Bitmap(c.Wscr, c.Hscr)
            c.DrawToBitmap(bmp, New System.Drawing.Rectangle(0, 0, c.Wscr, c.Hscr))
            For y = 0 To bmp.Height - 1
                ' A row counts when any of its pixels exactly equals the line colour. A blended
                ' edge pixel does not count.
                If Enumerable.Range(0, bmp.Width).Any(Function(x) bmp.GetPixel(x, y).ToArgb() = c.PLineColor.ToArgb()) Then rows.Add(y)
            Next
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub GraphControlCentresItsLinesAtTheTypedExaggerationAndLetsTheLastBeDeleted()
        ' Wscr and Hscr are set to match Size so that the transform and the bitmap cover the same
        ' 200 by 200 pixels.
        Dim c As New frmUC_DrawRect With {.Size = New System.Drawing.Size(200, 200), .Wscr = 200, .Hscr = 200, .VerticalExaggeration = 2.5}
        ' A wide line 10 high: the width fills the control, the 25 exaggerated units of height
        ' (42 pixels) are centred on row 100; a single-point line draws nothing.
        Dim id = c.AddLine({0.0, 100.0, 100.0, 110.0})
        Dim dot = c.AddLine({50.0, 105.0})
        ' The lines are transformed to screen coordinates before painting.
        c.TransformToScr()
        Dim rows = LineRows(c)
        ' The asserts allow a pixel or two of rounding around the expected extent and centre. If
        ' nothing were drawn, Max and Min on the empty list would throw.
        Assert.InRange(rows.Max - rows.Min, 40, 44)
        Assert.InRange((rows.Max + rows.Min) / 2, 98, 102)
        ' The dot is deleted first and then the wide line. After both deletions, no pixel of the
        ' line colour remains.
        c.DeleteLine(dot)
        c.DeleteLine(id)
        Assert.Empty(LineRows(c))
    End Sub

    <Fact>
    Public Sub PurgeStylesDeletesTheUnusedStylesOfEveryKindButStandard()
        Const S = "Autodesk.Civil.DatabaseServices.Styles."
        ' Styles are used in several ways. Contours is used by EG, and Tree and Elev by point 1.
        ' Layout is used by Main, and Sta by a label on Main. Lot is used by name only, through
        ' StyleName, and Area by the parcel area label. Every other style is unused except the
        ' "Standard" style names.
        Dim db = Open("purge.dwg", S & "SurfaceStyle 100", "  Name = Contours", S & "SurfaceStyle 101", "  Name = Border", S & "SurfaceStyle 102", "  Name = standard",
             "TinSurface 103", "  Name = EG", "  StyleId = #100",
             S & "PointStyle 104", "  Name = Tree", S & "PointStyle 105", "  Name = Marker", S & "PointLabelStyle 106", "  Name = Elev", S & "PointLabelStyle 107", "  Name = Name Only",
             "CogoPoint 108", "  PointNumber = 1", "  StyleId = #104", "  LabelStyleId = #106",
             S & "AlignmentStyle 109", "  Name = Layout", S & "AlignmentStyle 10A", "  Name = Design",
             S & "LabelStyle 10B", "  Name = Sta", "  Kind = AlignmentStationOffset", S & "LabelStyle 10C", "  Name = Sta Big", "  Kind = AlignmentStationOffset",
             "Alignment 10D", "  Name = Main", "  StyleId = #109", "Label 10E", "  FeatureId = #10D", "  StyleId = #10B",
             S & "ParcelStyle 10F", "  Name = Lot", S & "ParcelStyle 110", "  Name = Open Space",
             "Site 111", "  Name = Lots", "Parcel 112", "  Name = Lot 1", "  SiteId = #111", "  StyleName = Lot",
             S & "LabelStyle 115", "  Name = Area", "  Kind = ParcelArea", S & "LabelStyle 116", "  Name = Area Big", "  Kind = ParcelArea", "ParcelAreaLabel 117", "  FeatureId = #112", "  StyleId = #115",
             S & "PipeStyle 113", "  Name = Standard", S & "PipeStyle 114", "  Name = Double Line")
        Dim frm As New frmPurgeStyles
        Dim log As String = Nothing
        OnDialog(Of frmPurgeStyles)(Sub(f)
                                        f.chkBox_SelectAll.Checked = True
                                        f.btnOk.PerformClick()
                                        log = f.txtProgress.Text
                                        f.Close()
                                    End Sub)
        frm.ShowDialog()
        ' Line breaks in the log are turned into "|" to compare it as one string. It ends in
        ' "Purge Finished" followed by a trailing space. The surface-label line shows that this
        ' kind is skipped.
        Assert.Equal("Starting Purge|Surface Labels Styles are not purged in Civil 3d 2008|Deleted Surface Style Border|Deleted Point Style Marker|" &
                     "Deleted Label Style Name Only|Deleted Alignment Style Design|Deleted Alignment Label Style Sta Big|Deleted Parcel Label Style Area Big|Deleted Parcel Style Open Space|" &
                     "Deleted Pipe Style Double Line|Purge Finished ", log.Replace(vbCrLf, "|"))
        ' The lowercase "standard" surface style survives, so the Standard exemption does not
        ' depend on case. Structure styles are left out of the comparison.
        Assert.Equal({"Standard", "Standard", "Contours", "standard", "Tree", "Elev", "Layout", "Sta", "Lot", "Standard", "Area"},
                     db.AllObjects.OfType(Of Autodesk.Civil.DatabaseServices.Styles.StyleBase).Where(Function(x) Not x.IsErased AndAlso Not TypeOf x Is Autodesk.Civil.DatabaseServices.Styles.StructureStyle).Select(Function(x) x.Name).ToArray())
    End Sub

    Private Function SelectionDrawing() As Autodesk.AutoCAD.EditorInput.Editor
        ' Roads holds two polylines with elevations 12 and 30 and a circle with no elevation.
        ' Walks holds one line.
        Open("sel.dwg", "LayerTableRecord 100", "  Name = Roads", "Polyline 101", "  Layer = Roads", "  Elevation = 12",
             "Polyline 102", "  Layer = Roads", "  Elevation = 30", "Line 103", "  Layer = Walks", "Circle 104", "  Layer = Roads")
        SelectionSetHelper.CleanHelper()
        Return AcApp.DocumentManager.MdiActiveDocument.Editor
    End Function

    ''' <summary>Runs the selection set dialog: the layers of the picked objects, the elevation typed, Analyze, OK.</summary>
    Private Function SelectByLayerAndElevation(elevation As String, Optional picks As String = "101") As String
        Dim ed = SelectionDrawing()
        ' The picks are handles separated by spaces. The default picks the Roads polyline, so the
        ' picked layer is Roads.
        StandIn.CommandLine.SetInput(New StringReader(picks & vbLf))
        Dim result As String = Nothing
        OnDialog(Of frmSelectionSet)(Sub(f)
                                         f.CheckBoxPickLayer.Checked = True
                                         f.ButtonPickObjects.PerformClick()
                                         f.CheckBoxPickElevation.Checked = True
                                         f.TextBoxSearchElevations.Text = elevation
                                         f.ButtonAnalyze.PerformClick()
                                         result = f.TextBoxSearchLayers.Text & ": " & f.LabelResults.Text
                                         ' The layer text and the result label are read before OK,
                                         ' because OK closes the dialog.
                                         f.cmdOK.PerformClick()
                                     End Sub)
        Assert.Equal(DialogResult.OK, New frmSelectionSet("help").ShowDialog())
        Dim implied = ed.SelectImplied()
        ' After OK, the chosen objects are left as the editor's implied selection. Their
        ' hexadecimal handles are joined after the dialog text; if nothing is selected, an empty
        ' string is added.
        Return result & " " & If(implied.Value Is Nothing, "", String.Join(",", implied.Value.GetObjectIds().Select(Function(i) i.Handle.ToString())))
    End Function

    <Fact>
    Public Sub SelectionSetSelectsTheObjectsOfThePickedLayerInTheElevationRange()
        ' Of the Roads objects, only the polyline at 12 lies in 10-20. The one at 30 is outside,
        ' and the circle has no elevation.
        Assert.Equal("Roads: 1 objects selected! 101", SelectByLayerAndElevation("10-20"))
    End Sub

    <Fact>
    Public Sub SelectionSetElevationBelowAValueComparesWithThatValue()
        Assert.Equal("Roads: 1 objects selected! 101", SelectByLayerAndElevation("<20"))
    End Sub

    <Fact>
    Public Sub SelectionSetElevationAboveANegativeValueComparesWithThatValue()
        ' Both polylines, at 12 and 30, lie above -5. The circle is still left out, so with any
        ' elevation typed, only objects carrying an elevation can match.
        Assert.Equal("Roads: 2 objects selected! 101,102", SelectByLayerAndElevation(">-5"))
    End Sub

    <Fact>
    Public Sub SelectionSetInAndModeTakesTheObjectsOfEitherPickedLayer()
        ' With no elevation typed, every object on either picked layer is selected, the circle
        ' included.
        Assert.Equal("Roads,Walks: 4 objects selected! 101,102,103,104", SelectByLayerAndElevation("", "101 103"))
    End Sub

    <Fact>
    Public Sub SelectionSetOfAChosenPointGroupHoldsItsPoints()
        ' The Trees group includes point numbers 1 and 3, which are handles 101 and 103. Point 2
        ' is left out.
        Open("grp.dwg", "PointGroup 100", "  Name = Trees", "  IncludeNumbers = 1,3",
             "CogoPoint 101", "  PointNumber = 1", "CogoPoint 102", "  PointNumber = 2", "CogoPoint 103", "  PointNumber = 3")
        Dim f As New frmSelectionSet("help")
        Dim groups As New ComboBox
        ' The handler is called directly, with a combo box standing in as the sender. Index 1
        ' selects Trees rather than "_All Points".
        groups.Items.AddRange({"_All Points", "Trees"})
        groups.SelectedIndex = 1
        f.PointGrps_SelectionChanged(groups)
        Assert.Equal({"101", "103"}, f.GetSelection().GetObjectIds().Select(Function(i) i.Handle.ToString()).ToArray())
        f.Dispose()
    End Sub

    ''' <summary>
    ''' The host is shared by every test of this class and is created once, on the first LISP call.
    ''' </summary>
    Private Shared host As HostStart.Host

    ''' <summary>A LISP call through the start program's host (the plug-in loaded once), on the active drawing.</summary>
    Private Shared Function Lisp(text As String) As String
        If host Is Nothing Then
            host = New HostStart.Host()
            ' The plug-in is loaded from the assembly that defines FieldMappingToOBD, so its LISP
            ' functions become callable.
            host.Load(GetType(FieldMappingToOBD).Assembly)
            ' Its dialog timer is stopped: other test classes' hosts take the dialog lines of their own tests.
            host.Stop()
        End If
        ' The result is printed in LISP syntax, so nil, T, numbers and lists can be compared as
        ' text.
        Return HostStart.Lisp.Print(host.CallLisp(text))
    End Function

    <Fact>
    Public Sub ExtendedDataTagsTheEntityUnderItsApplication()
        Dim db = Open("xd.dwg", "RegAppTableRecord 100", "  Name = TAGS", "Line 101", "  End = 10,0,0", "Circle 102", "  Radius = 2")
        ' "#101" in the LISP text refers to the entity with handle 101. Both setters return nil.
        Assert.Equal("nil", Lisp("(CE_ExtendedData #101 ""TAGS"" ""valve"")"))
        Assert.Equal("nil", Lisp("(CE_ExtendedData2 #102 ""TAGS"" ""hydrant"")"))
        ' Without a value, this call returns nil and leaves the existing TAGS data on 102
        ' unchanged, as the check on 102 below shows.
        Assert.Equal("nil", Lisp("(CE_ExtendedData #102 ""TAGS"")"))
        Lisp("(ce_ldata_put #101 ""NOTES"" ""checked"")")
        ' Handles in the drawing text are hexadecimal, so they are passed as &H literals.
        Dim xd = Function(h As Integer, app As String) HostStart.Lisp.Print(db.GetObjectId(False, New Handle(h), 0).GetObject(OpenMode.ForRead).GetXDataForApplication(app))
        Assert.Equal("(""TAGS"" ""valve"")", xd(&H101, "TAGS"))
        Assert.Equal("(""TAGS"" ""hydrant"")", xd(&H102, "TAGS"))
        Assert.Equal("(""NOTES"" ""checked"")", xd(&H101, "NOTES"))
    End Sub

    ''' <summary>A workbook of pipes (name, network, size, material) on a sheet "Pipes".</summary>
    Private Function PipesWorkbook() As String
        Dim file = Path.Combine(folder, "pipes.xlsx")
        ' Rows are written from strings split on commas into 1-based cells, with the header in row
        ' 1. So P-1 is in row 2, P-2 in row 3, and P-3 in row 4.
        Dim wb = New Microsoft.Office.Interop.Excel.ApplicationClass().Workbooks.Add()
        Dim ws = wb.ActiveSheet
        ws.Name = "Pipes"
        Dim rows = {"Name,Network,Size,Material", "P-1,Storm,300,PVC", "P-2,Storm,450,Concrete", "P-3,Sanitary,200,PVC"}
        For r = 0 To rows.Length - 1
            Dim cells = rows(r).Split(","c)
            For c = 0 To cells.Length - 1
                ws.Cells(r + 1, c + 1).Value = cells(c)
            Next
        Next
        wb.SaveAs(file)
        ' Forward slashes keep the path usable inside a LISP string, where a backslash starts an
        ' escape.
        Return file.Replace("\", "/")
    End Function

    <Fact>
    Public Sub ExcelBridgeWritesIntoTheFoundRowAndSavesTheWorkbook()
        Dim file = PipesWorkbook()
        Open("xl.dwg")
        Assert.Equal("T", Lisp("(ce_ExcelOpen2 """ & file & """ ""Pipes"")"))
        ' P-2 is found in column A at row 3. The list is written across from column E, so E3 gets
        ' "checked" and F3 gets 12.5, and the call returns row 3.
        Assert.Equal("3", Lisp("(ce_ExcelWrite ""A"" ""P-2"" ""E"" (""checked"" 12.5))"))
        ' The row must match both columns, B Sanitary and D PVC, which gives row 4. "sewer" goes
        ' to F4.
        Assert.Equal("4", Lisp("(ce_ExcelWrite2 ""B"" ""Sanitary"" ""D"" ""PVC"" ""F"" (""sewer""))"))
        Assert.Equal("T", Lisp("(ce_ExcelSaveClose)"))
        Assert.Equal("T", Lisp("(ce_ExcelOpen """ & file & """)"))
        ' The workbook is reopened after saving, which proves the writes were saved. A sublist can
        ' give a cell name or a column with a row. The number 12.5 comes back as the text "12.5".
        Assert.Equal("((""E3"" ""checked"") (""F"" 3 ""12.5"") (""F4"" ""sewer""))", Lisp("(ce_ExcelReadMulti ((""E3"") (""F"" 3) (""F4"")))"))
        Assert.Equal("T", Lisp("(ce_ExcelClose)"))
    End Sub

    <Fact>
    Public Sub ExcelReadMultiEndsAtASublistOfAnotherShape()
        Dim file = PipesWorkbook()
        Open("xl.dwg")
        Lisp("(ce_ExcelOpen """ & file & """)")
        ' The third sublist gives its row as a real rather than an integer, so reading stops there
        ' and only the first two are returned.
        Assert.Equal("((""A2"" ""P-1"") (""A3"" ""P-2""))", Lisp("(ce_ExcelReadMulti ((""A2"") (""A3"") (""B"" 3.0)))"))
        Assert.Equal("T", Lisp("(ce_ExcelClose)"))
    End Sub

    <Fact>
    Public Sub ExcelFindMultiMatchesWholeCellsOrPartsWithTheWildCard()
        Dim file = PipesWorkbook()
        Open("xl.dwg")
        Lisp("(ce_ExcelOpen """ & file & """)")
        ' Rows are searched from row 1. "storm " with a trailing space and in lowercase still
        ' matches "Storm", so the comparison trims and ignores case. Row 3 is the row with both
        ' Storm and Concrete.
        Assert.Equal("3", Lisp("(ce_ExcelFindMulti 1 ((""B"" ""storm "") (""D"" ""Concrete"")))"))
        Assert.Equal("0", Lisp("(ce_ExcelFindMulti 1 ((""D"" ""conc"")))"))
        ' The plain search needs the whole cell to match, but the wildcard search also accepts a
        ' part of it, so "conc" finds Concrete in row 3.
        Assert.Equal("3", Lisp("(ce_ExcelFindMultiWildCard 1 ((""D"" ""conc"")))"))
        ' P-9 is not found, so the call returns 0. It still appends the row: the next search finds
        ' P-9 and Storm in row 5, just after the last data row 4.
        Assert.Equal("0", Lisp("(ce_ExcelWriteAndAdd ""A"" ""P-9"" ""A"" (""P-9"" ""Storm""))"))
        Assert.Equal("5", Lisp("(ce_ExcelFind ""A"" ""P-9"" ""B"" ""Storm"")"))
        Lisp("(ce_ExcelClose)")
        ' After the workbook is closed, reads give nil and writes give 0.
        Assert.Equal("nil", Lisp("(ce_ExcelRead ""A1"")"))
        Assert.Equal("0", Lisp("(ce_ExcelWrite ""A"" ""P-1"" ""E"" (""x""))"))
    End Sub

    <Fact>
    Public Sub ExcelListToExcelReturnsTheWrittenRowOrZero()
        Dim file = PipesWorkbook()
        Open("xl.dwg")
        Lisp("(ce_ExcelOpen2 """ & file & """ ""Pipes"")")
        ' The row must be an integer and the data a list. A valid call writes across from column A
        ' and returns that row.
        Assert.Equal("5", Lisp("(ce_ListToExcel 5 ""A"" (""P-4"" ""Storm""))"))
        ' When the row is given as text, the call returns 0 and row 5 keeps P-4, as the read below
        ' shows.
        Assert.Equal("0", Lisp("(ce_ListToExcel ""5"" ""A"" (""P-5""))"))
        ' When the data is a bare string rather than a list, the call returns 0 and nothing is
        ' written, so A6 reads nil.
        Assert.Equal("0", Lisp("(ce_ListToExcel 6 ""A"" ""P-6"")"))
        Assert.Equal("((""A5"" ""P-4"") (""B5"" ""Storm"") (""A6"" nil))", Lisp("(ce_ExcelReadMulti ((""A5"") (""B5"") (""A6"")))"))
        Lisp("(ce_ExcelClose)")
    End Sub
End Class
