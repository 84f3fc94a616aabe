' Exercises the plug-in's points and survey commands against a small drawing written as text and
' opened through the application's document manager. Each test queues dialog actions (lines
' starting with @) and prompt answers on the command line before showing a form or calling a
' command, then reads the results back from the drawing, the form's properties or the captured
' command-line output. Open must run first in every test: it points the command line at this
' instance's writer, loads the input and opens the drawing, and the first call also starts the
' shared host and loads the plug-in assembly into it. Points, Args and ShowModal are helpers that
' sort live COGO points, build LISP argument lists, and show a form the way the plug-in does.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The points and survey jobs: convert to COGO points, description keys, pack and rotate, stake-out, photo GPS,
''' user-defined data and the survey dialogs, each run through the plug-in's own forms and classes on a hand-made
''' drawing, with dialog actions and prompt answers fed through the start program's command line.
''' </summary>
Public Class PointsTests
    ''' <summary>
    ''' Shared across every test in the class, so the plug-in assembly is loaded into one host only
    ''' once, by whichever test opens a drawing first.
    ''' </summary>
    Private Shared host As HostStart.Host
    Private ReadOnly output As New StringWriter()

    ''' <summary>A drawing of two points, two MH blocks with an ELEV attribute, one text, styles, a group and a key.</summary>
    Private Const Survey As String =
"LayerTableRecord 100
  Name = Survey
BlockTableRecord 110
  Name = MH
AttributeDefinition 111
  OwnerId = #110
  Tag = ELEV
DBPoint 120
  Layer = Survey
  Position = 10,20,101.5
DBPoint 121
  Layer = 0
  Position = 30,40,102.5
BlockReference 130
  Layer = Survey
  BlockTableRecord = #110
  Position = 50,60,0
AttributeReference 131
  Tag = ELEV
  TextString = 99.25
BlockReference 132
  Layer = Survey
  BlockTableRecord = #110
  Position = 70,80,0
AttributeReference 133
  Tag = ELEV
  TextString = 98.75
DBText 140
  Position = 5,5,0
  TextString = 100.5 FG
PointStyle 150
  Name = Standard
PointStyle 151
  Name = Manhole
PointLabelStyle 160
  Name = Elevation Only
PointLabelStyle 161
  Name = Point#-Elev-Desc
CogoPoint 170
  PointNumber = 1
  Location = 0,0,100
  RawDescription = MH 12
  PointName = P1
CogoPoint 171
  PointNumber = 5
  Location = 100,0,90
  RawDescription = TREE OAK
PointGroup 180
  Name = Manholes
  IncludeRawDescriptions = MH*
PointDescriptionKeySet 190
  Name = Survey Keys
PointDescriptionKey 191
  Code = MH*
  Format = MANHOLE $1
  Layer = Survey
  OverrideLayer = True
  OverridePointStyle = True
  PointStyleId = #151
PointCreationSettings 1A0
  NextPointNumber = 10
"

    ''' <summary>Opens a hand-made drawing in the plug-in's session, with the command line's next input lines.</summary>
    Private Function Open(drawing As String, ParamArray input As String()) As Database
        ' A fresh file name per call keeps each test's drawing apart. The text written here is the
        ' hand-made object listing, saved under a .dwg extension, and the document manager opens
        ' it from that path.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "points_" & Guid.NewGuid().ToString("N") & ".dwg")
        File.WriteAllText(path, drawing)
        ' Output and input must be set before the drawing is opened, because the queued lines are
        ' consumed in order by whatever dialog or prompt runs next; answers that are out of step
        ' land on the wrong prompt.
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        AcApp.DocumentManager.Open(path)
        ' Only the first call creates the host. Later tests reuse it with the assembly already
        ' loaded.
        If host Is Nothing Then
            host = New HostStart.Host()
            host.Load(GetType(frmACADConvert).Assembly)
        End If
        ' The caller gets the database of the document that has just become active, so later
        ' lookups by handle match the numbers in the listing.
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    Private Shared Function Points(db As Database) As List(Of CogoPoint)
        ' Leaves out erased points and sorts by point number, so index positions in the assertions
        ' are stable. For example, with the numbers 1, 3, 5 and 9 in the drawing, element 2 is the
        ' point numbered 5.
        Return db.AllObjects.OfType(Of CogoPoint)().Where(Function(p) Not p.IsErased).OrderBy(Function(p) p.PointNumber).ToList()
    End Function

    ''' <summary>LISP-style arguments, as the start program builds them from "(NAME arg ...)".</summary>
    Private Shared Function Args(text As String) As ResultBuffer
        ' The text is wrapped as "(f ...)" and the first element, the dummy head f, is skipped.
        ' That way "((""a"" 1))" becomes a buffer whose single item is the list (("a" 1)).
        Return HostStart.Lisp.ToResultBuffer(HostStart.Lisp.Parse("(f " & text & ")").Skip(1))
    End Function

    Private Shared Sub ShowModal(frm As Form)
        ' Uses the application's modal-dialog call rather than Form.ShowDialog, so the form runs
        ' in the same loop that feeds it the queued @ actions.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
    End Sub

    <Fact>
    Public Sub ConvertCivil3dMakesDescriptionKeysStylesLayersAndSymbolBlocksFromACsvFile()
        ' Each run gets its own folder, because the converter reads both the CSV and the symbol
        ' drawings from the directory typed into txtDirectory.
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "keys_" & Guid.NewGuid().ToString("N"))).FullName
        ' The first line "2" is a record count and is followed by two keys. The third line,
        ' "short,line", has only two fields, and the test expects it to yield no key. In the MH*
        ' row the fields, in order, are the code, the format, the layer, the symbol block and the
        ' symbol layer.
        File.WriteAllText(IO.Path.Combine(dir, "Site Keys.csv"), "2" & vbLf & "MH*,MANHOLE $1,V-MH,MHSYM,V-SYM" & vbLf & "TR*,$*,V-TREE,," & vbLf & "short,line" & vbLf)
        ' The symbol drawing has the same name as the MHSYM field in the CSV. Its single circle of
        ' radius 1.5 is what should end up inside the MHSYM block definition.
        File.WriteAllText(IO.Path.Combine(dir, "MHSYM.dwg"), "Circle" & vbLf & "  Radius = 1.5" & vbLf)
        ' The actions are: pick the second source type, give the CSV path and the symbol folder,
        ' and set a label-layer prefix. Then convert and close with cancel.
        Dim db = Open(Survey, "@select ComboBox1 1", "@set txtDatabase " & IO.Path.Combine(dir, "Site Keys.csv"), "@set txtDirectory " & dir,
                      "@set txtPrefixLabelLayer P-", "@click cmdConvert", "@click cmdCancel")
        Using frm As New frmConvert
            ShowModal(frm)
        End Using
        ' The key set takes its name from the CSV file name without its extension.
        Dim keys = db.AllObjects.OfType(Of PointDescriptionKeySet)().Single(Function(k) k.Name = "Site Keys")
        Dim mh = CType(keys("MH*"), PointDescriptionKey)
        ' Only two keys are expected, in file order, so the record-count line and the short line
        ' both produce nothing.
        Assert.Equal({"MH*", "TR*"}, keys.Keys.Select(Function(k) k.Code))
        ' The prefix typed into txtPrefixLabelLayer is put in front of the CSV layer, so V-MH
        ' becomes P-V-MH.
        Assert.Equal("P-V-MH", mh.Layer)
        Assert.Equal("Standard", mh.PointLabelStyle)
        ' The converter makes a point style named after the key code and ties its marker to the
        ' symbol block and to the symbol layer from the CSV.
        Dim style = CType(mh.PointStyleId.Target, Autodesk.Civil.DatabaseServices.Styles.PointStyle)
        Assert.Equal("MH*", style.Name)
        Assert.Equal("MHSYM", style.MarkerSymbolName)
        Assert.Equal("V-SYM", style.MarkerLayer)
        Dim layers = db.AllObjects.OfType(Of LayerTableRecord)().Select(Function(l) l.Name).ToList()
        Assert.Contains("P-V-TREE", layers)
        Dim block = db.AllObjects.OfType(Of BlockTableRecord)().Single(Function(b) b.Name = "MHSYM")
        ' The circle must be owned by the new MHSYM definition, which shows that the symbol
        ' drawing was brought in as a block.
        Assert.Equal(1.5, db.AllObjects.OfType(Of Circle)().Single(Function(c) c.OwnerId = block.ObjectId).Radius)
        ' Bringing in the block must leave no live references to it in the drawing.
        Assert.False(db.AllObjects.OfType(Of BlockReference)().Any(Function(r) Not r.IsErased AndAlso r.BlockTableRecord = block.ObjectId))
    End Sub

    <Fact>
    Public Sub PackPointsRenumbersThePointsFromTheStartNumberInOrder()
        ' Two more points are added, numbered 9 and 3, so before packing the numbers are 1, 3, 5
        ' and 9.
        Dim db = Open(Survey & "CogoPoint 172" & vbLf & "  PointNumber = 9" & vbLf & "CogoPoint 173" & vbLf & "  PointNumber = 3" & vbLf,
                      "@set txtStart 2", "@click cmdOk")
        Using frm As New frmPackPoints
            ShowModal(frm)
        End Using
        ' After packing, the test expects the numbers 1 to 4 with nothing missing.
        Assert.Equal({1UI, 2UI, 3UI, 4UI}, Points(db).Select(Function(p) p.PointNumber))
        ' Only point 1 had a name in the listing, and the names stay with their points through
        ' renumbering.
        Assert.Equal({"P1", "", "", ""}, Points(db).Select(Function(p) p.PointName))
        ' TREE OAK was number 5, third in the old order, and it is still third after packing, so
        ' the relative order is kept.
        Assert.Equal("TREE OAK", Points(db)(2).RawDescription)
    End Sub

    <Fact>
    Public Sub LandProjectRotateTurnsTheSelectedPointsAboutTheBasePoint()
        ' The prompt answers are the handles of both COGO points, the base point 100,0 and the
        ' angle 90.
        Dim db = Open(Survey, "170 171", "100,0", "90")
        Call New rotator().RotPoint()
        Dim pts = Points(db)
        ' Point 1 at (0,0) is 100 units west of the base. Turned 90 degrees counterclockwise about
        ' (100,0), it lands at (100,-100), and its elevation of 100 is unchanged.
        Assert.Equal(100.0, pts(0).Easting, 6)
        Assert.Equal(-100.0, pts(0).Northing, 6)
        Assert.Equal(100.0, pts(0).Elevation)
        ' Point 5 sits on the base point, so rotating it leaves it at (100,0).
        Assert.Equal(100.0, pts(1).Easting, 6)
        Assert.Equal(0.0, pts(1).Northing, 6)
    End Sub

    <Fact>
    Public Sub RotatePointsDialogExplainsEachMethodAndShowsItsAngleBox()
        ' The third method is selected, the controls are dumped with @show, and the dialog is
        ' closed with cancel. Only the dump is checked.
        Open(Survey, "@select cboMethod 2", "@show", "@close cancel")
        Using frm As New frmRotatePoints
            ShowModal(frm)
        End Using
        ' With this method the angle box keeps "0" while its label is hidden, and the dumped
        ' explanation text speaks of a fixed 90 degree turn.
        Assert.Contains("txtRotateAdditional (TextBox): ""0""", output.ToString())
        Assert.Contains("lblRotateAdditional (Label, hidden)", output.ToString())
        Assert.Contains("every point will be rotated 90 degrees", output.ToString())
    End Sub

    <Fact>
    Public Sub SurveyUdpListsEachPointPropertyWithItsValue()
        ' Two classifications are added. Survey holds Crew, MM1 (default 0.5) and Found. Lots
        ' applies to parcels and holds LotNo. Point 7 has values only for Crew and Found.
        Dim db = Open(Survey & "UDPClassification 1B0" & vbLf & "  Name = Survey" & vbLf & "UDPString 1B1" & vbLf & "  Name = Crew" & vbLf &
                      "UDPDouble 1B2" & vbLf & "  Name = MM1" & vbLf & "  DefaultValue = 0.5" & vbLf & "UDPBoolean 1B3" & vbLf & "  Name = Found" & vbLf &
                      "UDPClassification 1C0" & vbLf & "  Name = Lots" & vbLf & "  AppliesTo = Parcel" & vbLf & "UDPInteger 1C1" & vbLf & "  Name = LotNo" & vbLf &
                      "CogoPoint 174" & vbLf & "  PointNumber = 7" & vbLf & "  UDPValues = Crew=B; Found=True" & vbLf)
        Dim rb As ResultBuffer
        Using tr = db.TransactionManager.StartTransaction()
            ' The point is looked up by handle 174 inside an open transaction, which the UDP
            ' reader runs within.
            rb = SurveyUDPClass.ProcessCogoPointsForUDP(db.GetObjectId(False, New Handle(&H174), 0))
        End Using
        ' Each property of the Survey classification appears in definition order. MM1 has no value
        ' on the point and so shows its default 0.5, and Found comes back as the string "True".
        ' LotNo from the parcel classification does not appear.
        Assert.Equal("((""Crew"" ""B"") (""MM1"" 0.5) (""Found"" ""True""))", HostStart.Lisp.Print(rb))
    End Sub

    <Fact>
    Public Sub OutputSettingsDialogListsThePointGroupsAndHandsBackTheChoices()
        ' A second group, Topo, is added. After the dump, the SDR button is chosen, Topo is picked
        ' and the dialog is accepted.
        Open(Survey & "PointGroup 181" & vbLf & "  Name = Topo" & vbLf, "@show", "@click rbSdr", "@set cboPointGroup Topo", "@close ok")
        Using frm As New frmSetup
            ' The caller presets the options: a .auf file name, format index 0, imperial units and
            ' US survey feet.
            frm.ucs = True : frm.Filename = "/tmp/job.auf" : frm.LayoutDefaultFileExt = 0 : frm.chkMetric = False : frm.chkUsFeetProperty = True
            Assert.Equal(DialogResult.OK, Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm))
            ' Choosing SDR changes the file name's extension to .sdr and sets format index 1. The
            ' US feet choice is handed back unchanged.
            Assert.Equal("/tmp/job.sdr", frm.Filename)
            Assert.Equal(1, frm.LayoutDefaultFileExt)
            Assert.Equal("Topo", frm.PointGroup)
            Assert.True(frm.chkUsFeetProperty)
        End Using
        ' When the dump is taken, the combo lists the groups with _All Points last and shows
        ' Manholes, the first group, as selected.
        Assert.Contains("cboPointGroup (ComboBox): ""Manholes"" of [Manholes, Topo, _All Points]", output.ToString())
    End Sub

    <Fact>
    Public Sub OutputSettingsForCadPointsKeepsTheFormatOptionsApart()
        ' The actions choose GSI-8 and meters, then accept the dialog.
        Open(Survey, "@click rbGsi8", "@click rbMeters", "@close ok")
        Using frm As New frmSetup_ACAD
            frm.Filename = "/tmp/job.sdr" : frm.LayoutDefaultFileExt = 1 : frm.chkMetric = True
            ShowModal(frm)
            Assert.Equal("/tmp/job.gsi", frm.Filename)
            ' GSI gives the .gsi extension and format index 3, and choosing meters sets optlGSIopt
            ' to 1.
            Assert.Equal(3, frm.LayoutDefaultFileExt)
            Assert.Equal(1, frm.optlGSIopt)
        End Using
    End Sub

    <Fact>
    Public Sub SetupEntryPointsHandBackTheGsiUnitAndPointGroupPassedIn()
        ' One queued close answers each of the two dialogs that the two LISP calls open.
        Open(Survey & "PointGroup 181" & vbLf & "  Name = Topo" & vbLf, "@close ok", "@close ok")
        ' GSI unit 0 = feet, 1 = meters; the group passed in stays chosen over the first one
        Assert.Equal("(T nil 0 ""/tmp/job.gsi"" ""1"" ""0.1"" nil nil nil nil 3 0 ""MC"" ""Topo"" 1)",
                     HostStart.Lisp.Print(host.CallLisp("(NET_frmSetup T nil 0 ""/tmp/job.gsi"" ""1"" ""0.1"" 0 nil nil nil 3 0 ""Topo"")")))
        ' The CAD-points entry point takes no group argument. In the list it returns, the group is
        ' the empty string and two of the nil inputs come back as 0.
        Assert.Equal("(T 0 0 ""/tmp/job.gsi"" ""1"" ""0.1"" nil 0 0 0 3 1 ""MC"" """" 1)",
                     HostStart.Lisp.Print(host.CallLisp("(NET_frmSetup_Acad T nil 0 ""/tmp/job.gsi"" ""1"" ""0.1"" 0 nil nil nil 3 1)")))
    End Sub

    <Fact>
    Public Sub SdrDialogFillsItsDefaultsFromTheDrawingAndReturnsTheChoicesOnOk()
        ' The dialog's point number is replaced with 200 and it is accepted.
        Open(Survey, "@set txtPtNo 200", "@click cmdOK")
        Using frm As New frmSDR
            ' The data list gives the input and output extensions, the default point number and
            ' the metric flag that fill the dialog's defaults.
            frm.qGL_Data = Args("((""ext"" ""in"") (""ext2"" ""sdr"") (""PtNo"" ""100"") (""chkMetric"" 1))").AsArray()
            ShowModal(frm)
            Dim name = IO.Path.GetFileNameWithoutExtension(AcApp.DocumentManager.MdiActiveDocument.Name)
            ' Both file names are built from DWGPREFIX and the drawing name, with the ext and ext2
            ' extensions added. The typed 200 replaces the passed-in 100, and the metric flag 1
            ' comes back as T.
            Assert.Equal("((""txtFile"" """ & AcApp.GetSystemVariable("DWGPREFIX") & name & ".in"") (""txtOutFile"" """ & AcApp.GetSystemVariable("DWGPREFIX") & name & ".sdr"") (""txtPtNo"" ""200"") (""chkZ"" nil) (""chkMetric"" T) (""chkUSFeet"" nil))",
                         HostStart.Lisp.Print(frm.qGL_RetVal))
        End Using
    End Sub

    <Fact>
    Public Sub PointToLayoutDialogReturnsTheNumbersOfTheChosenPointGroups()
        ' The second option is chosen, the first point group is selected, and the dialog is
        ' accepted.
        Open(Survey, "@click optlOpt2", "@select lstPtGrp 0", "@click cmdOK")
        Using frm As New frmP2L
            frm.qGL_Data = Args("((""GetAllCoGoPtNos"" ""1""))").AsArray()
            ShowModal(frm)
            ' The result holds the option number, the flag that was passed in, and each chosen
            ' group with its point numbers as comma-ended text. Point 1 is the only MH* point,
            ' which gives "1,".
            Assert.Equal("(2 ""1"" ((""Manholes"" ""1,"")) 0)", HostStart.Lisp.Print(frm.qGL_RetVal))
        End Using
    End Sub

    <Fact>
    Public Sub AddFromToDialogHandsBackTheChosenSourcesAndDestinations()
        ' PIPES is added as a source, the second tab is opened, all destinations are selected and
        ' the dialog is accepted.
        Open(Survey, "@select lstSrcTables PIPES", "@click cmdSrcAdd", "@select TabControl1 1", "@click cmdDestSelectAll", "@click cmdOK")
        Using frm As New frmAddFromTo
            frm.Args = Args("((""tablesandcolumns"" ((""LOTS"" (""ID"" ""OWNER"")) (""PIPES"" (""TAG"")))) (""sourcetablescolumnsselected"" ((""LOTS"" ""OWNER""))) (""ATTRIBUTES"" ""BLOCKID""))")
            ShowModal(frm)
            ' PIPES is added with its only column, TAG, next to the LOTS/OWNER choice passed in.
            ' Both tables become destinations, and the ATTRIBUTES pair passes through unchanged.
            Assert.Equal("((""sourcetablescolumnsselected"" ((""LOTS"" ""OWNER"") (""PIPES"" ""TAG""))) (""destinationtablesselected"" (""LOTS"" ""PIPES"")) (""ATTRIBUTES"" ""BLOCKID""))",
                         HostStart.Lisp.Print(frm.Args))
        End Using
    End Sub

    <Fact>
    Public Sub SideshotDialogReturnsTheShotToPlace()
        ' Only the slope distance is overtyped before the shot is accepted.
        Open(Survey, "@set txtSlopeDistance 25.5", "@click cmdOk")
        Using frm As New frmAddBySideshot
            frm.Arguments = Args("((""hi"" 1.5) (""rodheight"" 2.0) (""horizontalangle"" ""45"") (""verticalangle"" 90.0) (""slopedistance"" 10.0) (""description"" ""TREE""))")
            ShowModal(frm)
            ' Every argument passed in comes back in its place, the slope distance becomes 25.5,
            ' and a returncode of "place" is appended.
            Assert.Equal("((""hi"" 1.5) (""rodheight"" 2.0) (""horizontalangle"" ""45"") (""verticalangle"" 90.0) (""slopedistance"" 25.5) (""description"" ""TREE"") (""returncode"" ""place""))",
                         HostStart.Lisp.Print(frm.Arguments))
        End Using
    End Sub

    <Fact>
    Public Sub LotStakeoutSetsAPointFromAGradingPointWithTheTextPickedAsSuffix()
        ' The answers are: point number 20, elevation taken from a COGO point, point 170 picked,
        ' an empty answer to end that pick, text 140 picked for the suffix, Y, then the elevation
        ' 98.5 typed and accepted. The final *cancel* ends the picking loop.
        Dim db = Open(Survey, "@set txtPointNumber 20", "@click optLotElev_AECCPoint", "@click cmdPickLotPts", "170", "", "140", "Y",
                      "@set txtElevation 98.5", "@click cmdOk", "*cancel*")
        Using frm As New frmLotStakeout
            ShowModal(frm)
            ' The form moves its point number on by one after setting a point.
            Assert.Equal("21", frm.txtPointNumber.Text)
        End Using
        Dim pt = Points(db).Single(Function(p) p.PointNumber = 20)
        ' The new point sits at point 170's position (0,0) with the typed elevation of 98.5.
        Assert.Equal({0.0, 0.0, 98.5}, {pt.Easting, pt.Northing, pt.Elevation})
        Assert.Equal("LOTPTS__20", pt.PointName)
        ' The picked text "100.5 FG" becomes the description after an F.
        Assert.Equal("F100.5 FG", pt.RawDescription)
        Assert.Equal("Standard", CType(pt.StyleId.Target, Autodesk.Civil.DatabaseServices.Styles.PointStyle).Name)
        ' The drawing's next point number, 10 in the listing, is left at 21, one past the point
        ' that was set.
        Assert.Equal(21, CInt(CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument).Settings.PointSettings.CreationSettings.NextPointNumber.Value))
    End Sub

    <Fact>
    Public Sub LotStakeoutTakesTheTypedElevationForAPickedLine()
        ' A line is added and picked at 12,3. The typed 105.25 is then lowered by the adjustment
        ' of -1, which gives 104.25.
        Dim db = Open(Survey & "Line 1F0" & vbLf & "  Start = 0,0,0" & vbLf & "  End = 20,0,0" & vbLf,
                      "@set txtPointNumber 30", "@set txtElevationAdjustment -1", "@click optLotElev_PickOther", "@click cmdPickLotPts", "1F0 12,3", "105.25", "", "", "", "N", "*cancel*")
        Using frm As New frmLotStakeout
            ShowModal(frm)
        End Using
        Dim pt = Points(db).Single(Function(p) p.PointNumber = 30)
        Assert.Equal({12.0, 3.0, 104.25}, {pt.Easting, pt.Northing, pt.Elevation})
    End Sub

    <Fact>
    Public Sub LotStakeoutRefusesAPointNumberInUse()
        ' Number 5 already belongs to TREE OAK, so the pick is refused with a message that the
        ' first close answers. The second close cancels the dialog.
        Dim db = Open(Survey, "@set txtPointNumber 5", "@click cmdPickLotPts", "@close ok", "@close cancel")
        Using frm As New frmLotStakeout
            ShowModal(frm)
        End Using
        ' Only the two points from the listing remain, so no point was made.
        Assert.Equal(2, Points(db).Count)
    End Sub

    ''' <summary>A small JPEG whose EXIF data holds a GPS position (degrees, hundredths of minutes and seconds) with its hemispheres.</summary>
    Private Shared Function Photo(folder As String, name As String, ns As Char, latDeg As Integer, latMin100 As Integer, ew As Char, lonDeg As Integer, lonMin100 As Integer, Optional latSec As Integer = 0, Optional lonSec As Integer = 0) As String
        ' Builds a little-endian TIFF block for an EXIF segment, with u16 and u32 writing values
        ' low byte first and entry writing one 12-byte directory entry.
        Dim t As New List(Of Byte)
        Dim u16 = Sub(v As Integer) t.AddRange({CByte(v And &HFF), CByte((v >> 8) And &HFF)})
        Dim u32 = Sub(v As Integer)
                      u16(v And &HFFFF) : u16(v >> 16)
                  End Sub
        Dim entry = Sub(tag As Integer, type As Integer, count As Integer, value As Integer)
                        u16(tag) : u16(type) : u32(count) : u32(value)
                    End Sub
        ' This is the TIFF header: "II" for byte order, the number 42, and offset 8 to the first
        ' directory.
        t.AddRange({&H49, &H49}) : u16(42) : u32(8)
        ' The first directory has one entry, the GPS directory pointer (tag 8825 hex) of type
        ' LONG. Its offset is 26, because 8 header bytes plus 2 for the count, 12 for the entry
        ' and 4 for the next-directory link make 26.
        u16(1) : entry(&H8825, 4, 1, 26) : u32(0)
        ' The GPS directory holds four entries. Tags 1 and 3 are the one-letter hemisphere
        ' references, stored inline as ASCII with a count of 2. Tags 2 and 4 each point at three
        ' RATIONALs, at 80 (26+2+48+4) for latitude and at 104 (80+24) for longitude.
        u16(4) : entry(1, 2, 2, AscW(ns)) : entry(2, 5, 3, 80) : entry(3, 2, 2, AscW(ew)) : entry(4, 5, 3, 104) : u32(0)
        ' Each rational is a numerator followed by a denominator. Minutes are given in hundredths,
        ' so 3075 over 100 is 30.75 minutes.
        For Each r In {latDeg, 1, latMin100, 100, latSec, 1, lonDeg, 1, lonMin100, 100, lonSec, 1}
            u32(r)
        Next
        Dim ms As New MemoryStream()
        Using bmp As New Drawing.Bitmap(8, 8)
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Dim jpg = ms.ToArray()
        ' An APP1 marker is followed by a big-endian length. That length covers its own two bytes,
        ' the six bytes of "Exif" plus two nulls, and the TIFF block, which is where the +8 comes
        ' from.
        Dim app1 As New List(Of Byte) From {&HFF, &HE1, CByte((t.Count + 8) >> 8), CByte((t.Count + 8) And &HFF)}
        app1.AddRange(Text.Encoding.ASCII.GetBytes("Exif" & vbNullChar & vbNullChar)) : app1.AddRange(t)
        Dim path As String = IO.Path.Combine(folder, name)
        ' The segment is inserted right after the JPEG's first two bytes, the start-of-image
        ' marker, ahead of everything the bitmap encoder wrote.
        File.WriteAllBytes(path, jpg.Take(2).Concat(app1).Concat(jpg.Skip(2)).ToArray())
        Return path
    End Function

    <Fact>
    Public Sub PhotoGpsPlacesABlockAtEachPhotosPositionInTheDrawingsCoordinateSystem()
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "photos_" & Guid.NewGuid().ToString("N"))).FullName
        ' The position is 45°30.75' N, 97°15.30' W.
        Dim a = Photo(dir, "a.jpg", "N"c, 45, 3075, "W"c, 97, 1530)
        ' The drawing gets a coordinate system through the unit-zone settings. The file is chosen
        ' in the open dialog, and MH answers the block-name prompt.
        Dim db = Open(Survey & "SettingsUnitZone 1D0" & vbLf & "  CoordinateSystemCode = UTM84-14N" & vbLf, "@set ComboBox#1 " & a, "@click Open", "MH")
        Call New netPhotoGPS().PhotoBlocks()
        ' All objects in the listing have handles up to 1D0, so a higher handle picks out only the
        ' references that the command inserted.
        Dim placed = db.AllObjects.OfType(Of BlockReference)().Where(Function(r) r.Handle.Value > &H1D0).ToList()
        Assert.Equal(1, placed.Count)
        Assert.Equal(636300.75, placed(0).Position.X, 0)
        Assert.Equal(5041366.18, placed(0).Position.Y, 0)
    End Sub

    <Fact>
    Public Sub PhotoGpsReadsTheSecondsAndPlacesNoBlockForAPhotoWithoutGps()
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "photos_" & Guid.NewGuid().ToString("N"))).FullName
        ' 45°30'45" N, 97°15'18" W: the same place as 45°30.75' N, 97°15.30' W
        Photo(dir, "a.jpg", "N"c, 45, 3000, "W"c, 97, 1500, 45, 18)
        ' The second photo is saved by the bitmap encoder alone, so it carries no EXIF GPS data.
        Using bmp As New Drawing.Bitmap(8, 8)
            bmp.Save(IO.Path.Combine(dir, "b.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Dim db = Open(Survey & "SettingsUnitZone 1D0" & vbLf & "  CoordinateSystemCode = UTM84-14N" & vbLf,
                      "@set ComboBox#1 " & dir, "@click Open", "@set ComboBox#1 ""a.jpg"" ""b.jpg""", "@click Open", "MH")
        Call New netPhotoGPS().PhotoBlocks()
        Dim placed = db.AllObjects.OfType(Of BlockReference)().Where(Function(r) r.Handle.Value > &H1D0).ToList()
        Assert.Equal(1, placed.Count)
        Assert.Equal(636300.75, placed(0).Position.X, 0)
        Assert.Equal(5041366.18, placed(0).Position.Y, 0)
    End Sub

    <Fact>
    Public Sub PhotoGpsAsksForTheBlockNameAgainAfterACancelledAnswer()
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "photos_" & Guid.NewGuid().ToString("N"))).FullName
        ' Both photos hold the same position, so whichever one is answered gives the single block.
        Photo(dir, "a.jpg", "N"c, 45, 3075, "W"c, 97, 1530)
        Photo(dir, "b.jpg", "N"c, 45, 3075, "W"c, 97, 1530)
        ' the first photo's name prompt is cancelled (its block fails with a message), the second's is answered
        Dim db = Open(Survey & "SettingsUnitZone 1D0" & vbLf & "  CoordinateSystemCode = UTM84-14N" & vbLf,
                      "@set ComboBox#1 " & dir, "@click Open", "@set ComboBox#1 ""a.jpg"" ""b.jpg""", "@click Open", "*cancel*", "@close ok", "MH")
        ' a message box that no answer closes (the second photo's, if it is not asked for) is closed after 10 s
        Using t As New Timer With {.Interval = 10000}
            ' The Windows Forms timer ticks on the UI thread while the command's dialogs run, and
            ' it closes the form opened last.
            AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form)().LastOrDefault()?.Close()
            t.Start()
            Call New netPhotoGPS().PhotoBlocks()
        End Using
        Assert.Equal(1, db.AllObjects.OfType(Of BlockReference)().Where(Function(r) r.Handle.Value > &H1D0).Count())
    End Sub

    <Fact>
    Public Sub PhotoGpsPlacesNothingInADrawingWithoutACoordinateSystem()
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "photos_" & Guid.NewGuid().ToString("N"))).FullName
        Dim a = Photo(dir, "a.jpg", "S"c, 33, 5200, "E"c, 151, 1250)
        ' Without unit-zone settings there is no coordinate system. The message this produces is
        ' closed by the queued @close ok.
        Dim db = Open(Survey, "@set ComboBox#1 " & a, "@click Open", "MH", "@close ok")
        Call New netPhotoGPS().PhotoBlocks()
        ' Only the two MH references from the listing remain.
        Assert.Equal(2, db.AllObjects.OfType(Of BlockReference)().Count())
    End Sub

    <Fact>
    Public Sub RoadStakeoutListsTheSitesAndRefusesAPointNumberInUse()
        ' A site called Phase 1 is added. Number 1 is already in use, so the pick is refused, the
        ' message is closed and the dialog is cancelled.
        Dim db = Open(Survey & "Site 1E0" & vbLf & "  Name = Phase 1" & vbLf, "@show", "@set txtPointNumber 1", "@click cmdPickLotPts", "@close ok", "@close cancel")
        Using frm As New frmRoadStakeOut
            ShowModal(frm)
        End Using
        ' The site list begins with <Siteless>, and the style combo shows the drawing's point
        ' styles in listing order.
        Assert.Contains("lstSites (ComboBox): ""<Siteless>"" of [<Siteless>, Phase 1]", output.ToString())
        Assert.Contains("cboPointStyle (ComboBox): ""Standard"" of [Standard, Manhole]", output.ToString())
        Assert.Equal(2, Points(db).Count)
    End Sub

    <Fact>
    Public Sub RoadStakeoutSetsAPointAtThePickWithTheProfileElevationAndStationInItsDescription()
        ' Main runs along X from 0 to 100, and its Main FG profile rises from 100 at station 0 to
        ' 105 at station 100.
        Dim db = Open(Survey & "Alignment 200" & vbLf & "  Name = Main" & vbLf & "AlignmentLine" & vbLf & "  Start = 0,0" & vbLf & "  End = 100,0" & vbLf &
                      "Profile 210" & vbLf & "  Name = Main FG" & vbLf & "  AlignmentId = #200" & vbLf & "ProfilePVI" & vbLf & "  Station = 0" & vbLf & "  Elevation = 100" & vbLf &
                      "ProfilePVI" & vbLf & "  Station = 100" & vbLf & "  Elevation = 105" & vbLf,
                      "@set txtPointNumber 20", "@set txtDescriptionPrefix CL", "@set txtDescriptionSuffix EP", "@check chkAddStationDesc on", "@check chkAddOffset off",
                      "@click cmdPickLotPts", "50,-10", "", "", "N", "*cancel*")
        Using frm As New frmRoadStakeOut
            ShowModal(frm)
        End Using
        Dim pt = Points(db).Single(Function(p) p.PointNumber = 20)
        ' The point sits at the picked location, and its elevation is the one the test expects
        ' from the profile.
        Assert.Equal({50.0, -10.0, 103.5}, {pt.Easting, pt.Northing, pt.Elevation})
        ' The description joins the prefix, the station as 0+050.00, the elevation to three places
        ' and the suffix, with underscores between them.
        Assert.Equal("CL_0+050.00_103.500_EP", pt.RawDescription)
    End Sub

    <Fact>
    Public Sub RoadStakeoutMarksAPickRightOfTheAlignmentWithAnR()
        Dim db = Open(Survey & "Alignment 200" & vbLf & "  Name = Main" & vbLf & "AlignmentLine" & vbLf & "  Start = 0,0" & vbLf & "  End = 100,0" & vbLf,
                      "@set txtPointNumber 20", "@set txtDescriptionPrefix CL", "@set txtDescriptionSuffix EP", "@check chkAddStationDesc off", "@check chkAddOffset on",
                      "@click cmdPickLotPts", "50,-10", "", "", "N", "*cancel*")
        Using frm As New frmRoadStakeOut
            ShowModal(frm)
        End Using
        ' The alignment runs toward +X, so a pick at Y = -10 is on its right. With offsets on and
        ' stations off, that gives CL_R_EP.
        Assert.Equal("CL_R_EP", Points(db).Single(Function(p) p.PointNumber = 20).RawDescription)
    End Sub

    <Fact>
    Public Sub RoadStakeoutPadsAStationPastTheFirstThousand()
        Dim db = Open(Survey & "Alignment 200" & vbLf & "  Name = Main" & vbLf & "AlignmentLine" & vbLf & "  Start = 0,0" & vbLf & "  End = 1100,0" & vbLf,
                      "@set txtPointNumber 20", "@set txtDescriptionPrefix CL", "@set txtDescriptionSuffix EP", "@check chkAddStationDesc on", "@check chkAddOffset off",
                      "@click cmdPickLotPts", "1005,-10", "", "", "N", "*cancel*")
        Using frm As New frmRoadStakeOut
            ShowModal(frm)
        End Using
        ' Station 1005 is written as 1+005.00, with the part after the plus padded to three
        ' digits. No profile exists, so no elevation appears between prefix and suffix.
        Assert.Equal("CL_1+005.00_EP", Points(db).Single(Function(p) p.PointNumber = 20).RawDescription)
    End Sub

    <Fact>
    Public Sub AcadConvertTurnsBlocksWithAnElevationAttributeIntoCogoPoints()
        ' The fifth object type is chosen, with block MH and its first attribute, ELEV. The
        ' description is MH and the name prefix SMH, and the source objects are set to be deleted.
        ' The answer "all" selects everything.
        Dim db = Open(Survey, "@select lstAcadObjType 4", "@select lstBlocks MH", "@select lstAtts 0", "@set txtDesc MH", "@set txtName SMH",
                      "@check chkDelete on", "@click cmdConvert", "all", "@close ok", "@close cancel")
        Using frm As New frmACADConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End Using
        ' New points begin at the next point number 10, so anything above 5 is new.
        Dim made = Points(db).Where(Function(p) p.PointNumber > 5).ToList()
        ' Each elevation comes from that block's ELEV text, in the order of the blocks.
        Assert.Equal({99.25, 98.75}, made.Select(Function(p) p.Elevation))
        Assert.Equal({50.0, 70.0}, made.Select(Function(p) p.Easting))
        Assert.Equal("SMH_10", made(0).PointName)
        ' The description MH matches key MH* with the format MANHOLE $1. There is no second word,
        ' so only MANHOLE is left after Trim.
        Assert.Equal("MANHOLE", made(0).FullDescription.Trim())
        ' Because chkDelete was on, both MH references are erased.
        Assert.False(db.AllObjects.OfType(Of BlockReference)().Any(Function(b) Not b.IsErased))
    End Sub

    <Fact>
    Public Sub SideshotDialogAsksAgainForAMeasurementThatIsNoNumber()
        ' A slope distance of "x" is refused with a message, which is closed. Then 25.5 is typed
        ' and accepted.
        Open(Survey, "@set txtSlopeDistance x", "@click cmdOk", "@close ok", "@set txtSlopeDistance 25.5", "@click cmdOk")
        Using frm As New frmAddBySideshot
            frm.Arguments = Args("((""hi"" 1.5) (""rodheight"" 2.0) (""horizontalangle"" ""45"") (""verticalangle"" 90.0) (""slopedistance"" 10.0))")
            ShowModal(frm)
            ' No description was passed in, so it comes back as an empty string.
            Assert.Equal("((""hi"" 1.5) (""rodheight"" 2.0) (""horizontalangle"" ""45"") (""verticalangle"" 90.0) (""slopedistance"" 25.5) (""description"" """") (""returncode"" ""place""))",
                         HostStart.Lisp.Print(frm.Arguments))
        End Using
    End Sub

    <Fact>
    Public Sub EBlockHandsBackOkWithDeltaUntickedAndItsBoxEmpty()
        Open(Survey, "@click cmdOk")
        ' The command is run through the host's LISP entry, and the queued click accepts its
        ' dialog at once.
        Dim result As String = HostStart.Lisp.Print(host.CallLisp("(CE_EBlock)"))
        Assert.StartsWith("((""returncode"" ""OK"")", result)
        Assert.EndsWith("(""delta"" nil) (""elevation delta"" 0.0))", result)
    End Sub

    <Fact>
    Public Sub LotStakeoutMakesNoPointWhenTheTypedElevationIsCancelled()
        ' The typed elevation prompt is cancelled, and the other answers after it run the loop
        ' out.
        Dim db = Open(Survey & "Line 1F0" & vbLf & "  Start = 0,0,0" & vbLf & "  End = 20,0,0" & vbLf,
                      "@set txtPointNumber 30", "@click optLotElev_PickOther", "@click cmdPickLotPts", "1F0 12,3", "*cancel*", "", "", "", "N", "*cancel*")
        Using frm As New frmLotStakeout
            ShowModal(frm)
        End Using
        ' Point number 30 must not exist after the cancelled elevation.
        Assert.DoesNotContain(30UI, Points(db).Select(Function(p) p.PointNumber))
    End Sub

    <Fact>
    Public Sub AcadConvertPutsLeftJustifiedTextAtItsInsertionPointInAttachmentPointMode()
        ' The third object type is converted, with "all" as the selection.
        Dim db = Open(Survey, "@select lstAcadObjType 2", "@click cmdConvert", "all", "@close ok", "@close cancel")
        Using frm As New frmACADConvert
            ShowModal(frm)
        End Using
        Dim made = Points(db).Single(Function(p) p.PointNumber > 5)
        ' The text's insertion point 5,5 gives the position, and its leading number 100.5 gives
        ' the elevation.
        Assert.Equal({5.0, 5.0, 100.5}, {made.Easting, made.Northing, made.Elevation})
    End Sub

    <Fact>
    Public Sub ConvertCivil3dReadsAFirstLineWithoutARecordCountAsADescriptionKey()
        Dim dir As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "keys_" & Guid.NewGuid().ToString("N"))).FullName
        ' The first line is already a key. With no count line, both lines are read as keys.
        File.WriteAllText(IO.Path.Combine(dir, "Site Keys.csv"), "MH*,MANHOLE $1,V-MH,," & vbLf & "TR*,$*,V-TREE,," & vbLf)
        Dim db = Open(Survey, "@select ComboBox1 1", "@set txtDatabase " & IO.Path.Combine(dir, "Site Keys.csv"), "@set txtDirectory " & dir,
                      "@click cmdConvert", "@click cmdCancel")
        Using frm As New frmConvert
            ShowModal(frm)
        End Using
        Dim keys = db.AllObjects.OfType(Of PointDescriptionKeySet)().Single(Function(k) k.Name = "Site Keys")
        Assert.Equal({"MH*", "TR*"}, keys.Keys.Select(Function(k) k.Code))
    End Sub

    <Fact>
    Public Sub AddFromToDialogOpensWithOnlyTheTableList()
        ' LOTS is added as a source and the dialog is accepted at once.
        Open(Survey, "@select lstSrcTables LOTS", "@click cmdSrcAdd", "@click cmdOK")
        Using frm As New frmAddFromTo
            frm.Args = Args("((""tablesandcolumns"" ((""LOTS"" (""ID"" ""OWNER"")))))")
            ShowModal(frm)
            ' LOTS is added with its first column, ID. Nothing was chosen as a destination, so the
            ' list is empty. No ATTRIBUTES pair was passed in, and none comes back.
            Assert.Equal("((""sourcetablescolumnsselected"" ((""LOTS"" ""ID""))) (""destinationtablesselected"" ()))", HostStart.Lisp.Print(frm.Args))
        End Using
    End Sub
End Class
