' Drives the relationship features of the loaded assembly end to end. Each test opens a fresh
' drawing built from a text description and creates relationships through LISP calls or the
' classes directly. It then edits objects in transactions and checks elevations, attribute text,
' stored keys and dictionaries. LISP results come back printed in LISP notation; commands read
' their prompt and dialog answers from the command line's input reader and write to its output
' writer. Auto-update tests first run CE_Add_Event, and queued edits are flushed by
' CE_Restart_Event or ce_Clear_Reactor_Queue. Handles in the drawing texts are hexadecimal, which
' is why objects are named with &H literals.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Relationships, run through the start program's host on hand-made drawings: the manager's LISP API and forms,
''' the auto-update events with their queue, and the reactor tracker.
''' </summary>
Public Class RelationshipTests
    ''' <summary>
    ''' Started once for the whole class by the shared initializer, so every test shares one host
    ''' and whatever the loaded assembly keeps in shared members, such as the reactor queue and the
    ''' tracker's file location; tests that rely on that state set it up themselves.
    ''' </summary>
    Private Shared ReadOnly Host As HostStart.Host = StartHost()

    ' Point 100 at (0,0) elevation 100, point 101 at (30,40), 50 apart; points 107 and 108 as far apart with a line
    ' between them; two SPOT blocks with an ELEV attribute; the slope label blocks.
    Private Const Drawing As String =
        "CogoPoint 100" & vbLf & "  Location = 0,0,100" & vbLf &
        "CogoPoint 101" & vbLf & "  Location = 30,40,50" & vbLf &
        "CogoPoint 107" & vbLf & "  Location = 200,0,90" & vbLf &
        "CogoPoint 108" & vbLf & "  Location = 230,40,40" & vbLf &
        "Line 109" & vbLf & "  Start = 200,0,0" & vbLf & "  End = 230,40,0" & vbLf &
        "BlockTableRecord 110" & vbLf & "  Name = SPOT" & vbLf &
        "BlockReference 111" & vbLf & "  BlockTableRecord = #110" & vbLf & "  Position = 60,80,0" & vbLf &
        "AttributeReference 112" & vbLf & "  OwnerId = #111" & vbLf & "  Tag = ELEV" & vbLf & "  TextString = 12.5" & vbLf &
        "BlockReference 113" & vbLf & "  BlockTableRecord = #110" & vbLf & "  Position = 90,120,0" & vbLf &
        "AttributeReference 114" & vbLf & "  OwnerId = #113" & vbLf & "  Tag = ELEV" & vbLf & "  TextString = 0" & vbLf &
        "BlockTableRecord 130" & vbLf & "  Name = lab_gr_u" & vbLf &
        "AttributeDefinition 131" & vbLf & "  OwnerId = #130" & vbLf & "  Tag = %GR" & vbLf &
        "BlockTableRecord 132" & vbLf & "  Name = lab_gr_d" & vbLf &
        "AttributeDefinition 133" & vbLf & "  OwnerId = #132" & vbLf & "  Tag = %GR" & vbLf

    ' A plane TIN surface z = 100 + x/10, a level feature line at elevation 10 along y = 50, points 100 and 101.
    Private Const Ground As String =
        "TinSurface 140" & vbLf & "  Name = EG" & vbLf & "  Vertices = 0,0,100; 100,0,110; 100,100,110; 0,100,100" & vbLf &
        "FeatureLine 150" & vbLf & "  Name = Ditch" & vbLf & "  Vertices = 10,50,10; 90,50,10" & vbLf & "  IsPI = True; True" & vbLf &
        "CogoPoint 100" & vbLf & "  Location = 20,30,0" & vbLf &
        "CogoPoint 101" & vbLf & "  Location = 35,55,0" & vbLf &
        "PointLabelStyle 160" & vbLf & "  Name = Standard" & vbLf

    ''' <summary>
    ''' Builds the shared host and loads the assembly holding ceRelationShip into it, which makes
    ''' its commands and LISP functions callable through the host.
    ''' </summary>
    Private Shared Function StartHost() As HostStart.Host
        ' A document is added before the assembly is loaded, so the load runs with a document
        ' already open.
        AcApp.DocumentManager.Add("")
        Dim h As New HostStart.Host()
        h.Load(GetType(CivilEssentials.ceRelationShip).Assembly)
        Return h
    End Function

    ''' <summary>
    ''' Writes the drawing text to a uniquely named .dwg file in the temp folder and opens it, so
    ''' each test starts from an unedited drawing and never reuses another test's file.
    ''' </summary>
    Private Shared Function Open(Optional text As String = Drawing) As Database
        Dim file As String = Path.Combine(Path.GetTempPath(), "relations_" & Guid.NewGuid.ToString("N") & ".dwg")
        IO.File.WriteAllText(file, text)
        Return AcApp.DocumentManager.Open(file).Database
    End Function

    ''' <summary>
    ''' Evaluates the expression in the host and prints the result in LISP notation: strings come
    ''' back in double quotes, lists in parentheses and an empty result as nil, which is the form
    ''' every assertion compares against.
    ''' </summary>
    Private Shared Function Lisp(expression As String) As String
        Return HostStart.Lisp.Print(Host.CallLisp(expression))
    End Function

    ''' <summary>Runs a command with its prompt and dialog answers; returns what it printed.</summary>
    Private Shared Function Command(name As String, ParamArray answers() As String) As String
        ' Output goes to a fresh writer for this one command and is put back on the console
        ' afterwards, so later commands and LISP calls do not write into this result.
        Dim output As New StringWriter
        StandIn.CommandLine.Output = output
        ' Answers are joined one per line with a closing line feed so the last answer is read as
        ' complete; answers starting with @ act on dialogs, the others answer prompts.
        StandIn.CommandLine.SetInput(New StringReader(String.Join(vbLf, answers) & vbLf))
        Host.RunCommand(name)
        StandIn.CommandLine.Output = Console.Out
        Return output.ToString
    End Function

    ''' <summary>
    ''' The handle is the hexadecimal one from the drawing text, so &amp;H101 finds the object
    ''' written as 101; it is opened for read and cast to the asked type, so a wrong type throws.
    ''' </summary>
    Private Shared Function Item(Of T As DBObject)(db As Database, handle As Long) As T
        Return DirectCast(db.TryGetObjectId(handle).GetObject(OpenMode.ForRead), T)
    End Function

    ''' <summary>A user's edit: the point's elevation changed in a transaction.</summary>
    Private Shared Sub SetElevation(db As Database, handle As Long, elevation As Double)
        ' Each call commits its own transaction, so with auto-update on it arrives as one separate
        ' edit.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            DirectCast(tr.GetObject(db.TryGetObjectId(handle), OpenMode.ForWrite), CogoPoint).Elevation = elevation
            tr.Commit()
        End Using
    End Sub

    ''' <summary>A user's erase: the object erased in a transaction.</summary>
    Private Shared Sub EraseObject(db As Database, handle As Long)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            tr.GetObject(db.TryGetObjectId(handle), OpenMode.ForWrite).Erase()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Points the reactor tracker at a new, empty file of its own.</summary>
    Private Shared Sub NewReactorFile()
        ' A unique file name keeps each test's tracker state apart; the file starts with an empty
        ' Classifications element.
        Dim file As String = Path.Combine(Path.GetTempPath(), "ReactorTracker_" & Guid.NewGuid.ToString("N") & ".xml")
        IO.File.WriteAllText(file, "<ReactorInformation><Classifications /></ReactorInformation>")
        CivilEssentials.ReactorTracker.XMLInformationFileLocation = file
        ' The in-memory information is replaced and marked loaded, so the tracker works from this
        ' empty state instead of reading an earlier file.
        CivilEssentials.ReactorTracker.ReactorInfo = New CivilEssentials.ReactorInformation
        CivilEssentials.ReactorTracker.IsLoaded = True
    End Sub

    ' ---- one test per job ----

    <Fact>
    Public Sub RelationshipIsStoredInTheDrawingAndMovingItsReferenceUpdatesTheTarget()
        Dim db As Database = Open()
        ' Adding returns the key, the target's handle joined to ELEV, and applies the relationship
        ' at once; points 100 and 101 are 50 apart in plan, from (0,0) to (30,40).
        Assert.Equal("""101-ELEV""", Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)"))
        ' 100 + 50 x 0.02 + 0.5
        Assert.Equal(101.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        ' Saving and reopening shows the relationship is kept in the drawing, not only in memory.
        Dim saved As String = Path.Combine(Path.GetTempPath(), "relations_" & Guid.NewGuid.ToString("N") & ".dwg")
        db.SaveAs(saved, DwgVersion.Current)

        db = AcApp.DocumentManager.Open(saved).Database
        Assert.Equal("(""101-ELEV"")", Lisp("(NETGetListOfRelationshipKeys ""reference"" #100)"))
        ' After the reference drops to 90, updating from handle 100 gives 90 + 50 x 0.02 + 0.5 =
        ' 91.5.
        SetElevation(db, &H100, 90)
        Command("CEUpdateOneRelationshipObject", "100")
        Assert.Equal(91.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub ALineElevationRelationshipOfTwoPointsIsWrittenUnderTheTargetsKeyAndDeleted()
        Open()
        Dim doc = CivilEssentials.ceApp.AeccCOMApp.ActiveDocument
        ' The relationship is built from COM objects of the active document, looked up by hex
        ' handle string.
        Dim relationship As New CivilEssentials.ceLineElevationtoLineElevation(doc.HandleToObject("100"), doc.HandleToObject("101"), 0.02, 0.5)
        ' Writing stores the definition under the target's key and lists that key as a reference
        ' key of point 100.
        relationship.WriteRelationShip()
        Assert.Equal("(""101-ELEV"")", Lisp("(NETGetListOfRelationshipKeys ""reference"" #100)"))
        Assert.Contains("(""slope"" 0.02) (""delta"" 0.5)", Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
        relationship.Delete()
        ' After Delete the target has no keys of either kind.
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #101)"))
    End Sub

    <Fact>
    Public Sub ALineElevationRelationshipRebuiltFromTheDrawingIsDetachedFromItsPointsWhenDeleted()
        Open()
        Dim doc = CivilEssentials.ceApp.AeccCOMApp.ActiveDocument
        Call New CivilEssentials.ceLineElevationtoLineElevation(doc.HandleToObject("100"), doc.HandleToObject("101"), 0.02, 0.5).WriteRelationShip()
        Dim stored As New Xml.XmlDocument
        ' The first stored value of the 101-ELEV entry in the ceRelationship dictionary is the XML
        ' definition; building from it takes the path used for relationships read back from a
        ' drawing.
        stored.LoadXml(CivilEssentials.Util.Read_From_Dictionary("ceRelationship", "101-ELEV").AsArray()(0).Value)
        Dim relationship As New CivilEssentials.ceLineElevationtoLineElevation(stored, "101-ELEV")
        relationship.Delete()
        ' Deleting the rebuilt relationship must clear the keys on both points, not only on the
        ' target.
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #100)"))
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #101)"))
    End Sub

    <Fact>
    Public Sub UpdatingAPointPassesOverARelationshipWhoseTargetBlockWasErased()
        Dim db As Database = Open()
        Lisp("(ceAddPointToBlockSlopeAndDeltaRelationship #100 #113 ""ELEV"" 0.01 1)")
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        ' Only the block target is erased; its relationship stays stored.
        EraseObject(db, &H113)
        Dim saved As String = Path.Combine(Path.GetTempPath(), "relations_" & Guid.NewGuid.ToString("N") & ".dwg")
        db.SaveAs(saved, DwgVersion.Current)

        db = AcApp.DocumentManager.Open(saved).Database
        ' Both keys are still listed for point 100 in the order added, so the update must pass
        ' over the first, whose block is gone, and still apply the second: 90 + 1 + 0.5 = 91.5.
        Assert.Equal("(""113-ELEV"" ""101-ELEV"")", Lisp("(NETGetListOfRelationshipKeys ""reference"" #100)"))
        SetElevation(db, &H100, 90)
        Command("CEUpdateOneRelationshipObject", "100")
        Assert.Equal(91.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub ARelationshipWhoseLinkedBlockIsGoneIsListedAsBroken()
        Dim db As Database = Open()
        ' Point 101 is the reference and block 113 the target, so the key is 113-ELEV.
        Lisp("(ceAddPointToBlockSlopeAndDeltaRelationship #101 #113 ""ELEV"" 0.01 1)")
        EraseObject(db, &H113)
        Dim saved As String = Path.Combine(Path.GetTempPath(), "relations_" & Guid.NewGuid.ToString("N") & ".dwg")
        db.SaveAs(saved, DwgVersion.Current)

        AcApp.DocumentManager.Open(saved)
        ' A broken key's info opens with the broken message and still lists what is stored.
        Dim info As String = Lisp("(NETGetRelationshipInfo ""113-ELEV"")")
        Assert.StartsWith("(""Relationship is Broken / Doesn't Exist """, info)
        ' the block link is listed with no block name to give, and its handle
        Assert.Contains("(""update type"" ""BLOCKXYZ"") (""Insert Block"" """")", info)
        Assert.Contains("(""Block Handle"" ""113"")", info)
    End Sub

    <Fact>
    Public Sub ARelationshipWhoseProfileIsGoneIsListedWithoutItsProfile()
        ' an alignment along the x axis with a profile from elevation 100 to 110 over its 100 units
        Dim db As Database = Open(Ground &
            "Alignment 170" & vbLf & "  Name = Main" & vbLf &
            "AlignmentLine" & vbLf & "  Start = 0,0" & vbLf & "  End = 100,0" & vbLf &
            "Profile 171" & vbLf & "  Name = Main FG" & vbLf & "  AlignmentId = #170" & vbLf &
            "ProfilePVI" & vbLf & "  Station = 0" & vbLf & "  Elevation = 100" & vbLf &
            "ProfilePVI" & vbLf & "  Station = 100" & vbLf & "  Elevation = 110" & vbLf)
        ' Point 101 takes its elevation from the profile; erasing the profile leaves the
        ' relationship stored with empty reference information.
        Assert.Equal("""101-ELEV""", Lisp("(ceAddProfileToPointSlopeAndDeltaRelationship #171 #101 0.02 0.5)"))
        EraseObject(db, &H171)
        Dim saved As String = Path.Combine(Path.GetTempPath(), "relations_" & Guid.NewGuid.ToString("N") & ".dwg")
        db.SaveAs(saved, DwgVersion.Current)

        AcApp.DocumentManager.Open(saved)
        ' the profile link is listed with no alignment, profile or station to give
        Assert.Contains("(""type"" ""Profile Station & Offset updates a Point via Slope and Delta"") (""reference information"" ())",
                        Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
    End Sub

    <Fact>
    Public Sub WithAutoUpdateOnAnEditOfTheReferenceUpdatesTheTargetsInTurn()
        Dim db As Database = Open()
        ' A chain: point 100 drives point 101, which in turn drives block 113.
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        Lisp("(ceAddPointToBlockSlopeAndDeltaRelationship #101 #113 ""ELEV"" 0.01 1)")
        Command("CE_Add_Event")
        ' After the edit to 80, CE_Restart_Event runs so anything still queued is processed before
        ' checking: 80 + 50 x 0.02 + 0.5 = 81.5.
        SetElevation(db, &H100, 80)
        Command("CE_Restart_Event")
        ' Block 113 at (90,120) lies 60 and 80 from point 101 in x and y, which gives the 100 in
        ' the comment below.
        Assert.Equal(81.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        ' the block follows the point that followed: 81.5 + 100 x 0.01 + 1, at the drawing's precision of 2
        Assert.Equal("83.50", Item(Of AttributeReference)(db, &H114).TextString)
    End Sub

    <Fact>
    Public Sub ReactorTrackerDialogSwitchesTheClassificationsOnAndSavesThem()
        NewReactorFile()
        ' The reactor is added with nil as its third argument and first reads back as disabled.
        Assert.Equal("""InvertLabels Reactor Entry Added""", Lisp("(NET_AddReactorToTracker ""InvertLabels"" ""invert labels"" nil)"))
        ' The dialog reads its clicks from the command line input, so they are set before it is
        ' shown: chkAll ticks the classifications and cmdOk saves them.
        StandIn.CommandLine.SetInput(New StringReader("@click chkAll" & vbLf & "@click cmdOk" & vbLf))
        Assert.Equal("""Success""", Lisp("(NET_ShowReactors)"))
        ' The name can come as the second argument after nil or as the only argument; both show
        ' the reactor enabled.
        Assert.Equal("(""InvertLabels"" ""invert labels"" T)", Lisp("(NET_GetReactorToTrack nil ""InvertLabels"")"))
        Assert.Equal("(""InvertLabels"" ""invert labels"" T)", Lisp("(NET_GetReactorToTrack ""InvertLabels"")"))
        ' The file on disk now holds the enabled state, so OK wrote it out.
        Assert.Contains("<IsEnabled>true</IsEnabled>", File.ReadAllText(CivilEssentials.ReactorTracker.XMLInformationFileLocation))
    End Sub

    ' ---- the rules and error paths they rest on ----

    <Fact>
    Public Sub AnEntityOfTheWrongKindGivesNilAndStoresNothing()
        Dim db As Database = Open()
        ' #101 is a point, not a block reference, so the block relationship is refused.
        Assert.Equal("nil", Lisp("(ceAddPointToBlockSlopeAndDeltaRelationship #100 #101 ""ELEV"" 0.01 1)"))
        ' Without its delta the call is refused.
        Assert.Equal("nil", Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02)"))
        ' Neither refused call changed point 101 from its drawn 50 or stored a key.
        Assert.Equal(50, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #100)"))
    End Sub

    <Fact>
    Public Sub SlopeLabelTextShowsDistanceAndGradeAlongTheLineWithALeaderDownhill()
        Dim db As Database = Open()
        ' Points 107 (200,0,90) and 108 (230,40,40) are 50 apart in plan and 50 apart in
        ' elevation, a grade of 50/50; the test expects the text at handle 134 and the leader at
        ' 135.
        Assert.Equal("""134-TEXT""", Lisp("(ceAddPointToPointSlopeLabel #107 #108 T T T T T nil 10.0 1.0 2.5 #109)"))
        ' 50 apart along the line, 50 down: at the drawing's precisions of 2, centred on the midpoint
        Dim label As DBText = Item(Of DBText)(db, &H134)
        Assert.Equal("50m @ 100.00%", label.TextString)
        Assert.Equal(215, label.Position.X, 6)
        Assert.Equal(20, label.Position.Y, 6)
        ' a leader of 10 centred on the 50, starting on the lower point's side
        Dim leader As Leader = Item(Of Leader)(db, &H135)
        ' The line runs in direction (0.6, 0.8); 5 either side of the midpoint (215,20) gives
        ' (218,24), towards the lower point 108, and (212,16).
        Assert.Equal(0, leader.Vertices(0).DistanceTo(New Autodesk.AutoCAD.Geometry.Point3d(218, 24, 0)), 6)
        Assert.Equal(0, leader.Vertices(1).DistanceTo(New Autodesk.AutoCAD.Geometry.Point3d(212, 16, 0)), 6)
    End Sub

    <Fact>
    Public Sub ASlopeLabelKeepsItsTextWhenItsLineIsGoneAndDeletingItDetachesTheLeader()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeLabel #107 #108 T T T T T nil 10.0 1.0 2.5 #109)")
        ' The line is erased before point 107 is edited and the update is run.
        EraseObject(db, &H109)
        SetElevation(db, &H107, 80)
        Command("CEUpdateOneRelationshipObject", "107")
        ' the run along the line cannot be measured: the label is left as it was
        Assert.Equal("50m @ 100.00%", Item(Of DBText)(db, &H134).TextString)
        ' The leader carries the label's key among its update keys, and deleting the label
        ' relationship removes it.
        Assert.Equal("(""134-TEXT"")", Lisp("(NETGetListOfRelationshipKeys ""update"" #135)"))
        Lisp("(NETDeleteARelationship ""134-TEXT"")")
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""update"" #135)"))
    End Sub

    <Fact>
    Public Sub ASlopeLabelThatCannotMeasureItsLineLeavesLaterEditsUpdatingTheirTargets()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeLabel #107 #108 T T T T T nil 10.0 1.0 2.5 #109)")
        ' An unrelated relationship: point 101 follows point 100 with slope 0 and delta 1.
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0 1)")
        EraseObject(db, &H109)
        Command("CE_Add_Event")
        ' The label's failed update from the 107 edit must not stop the next edit: 10 + 0 + 1 =
        ' 11, with no restart command needed.
        SetElevation(db, &H107, 80)
        SetElevation(db, &H100, 10)
        Assert.Equal(11, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub SurfaceElevationGoesToThePointAndOnlyItsThreeItemsAreTaken()
        Dim db As Database = Open(Ground)
        ' Point 100 at (20,30) takes z = 100 + 20/10 = 102 from the plane surface.
        Assert.Equal("""100-ELEV""", Lisp("(ceAddSurfaceToPointRelationship #140 #100 ""ELEV"")"))
        Assert.Equal(102, Item(Of CogoPoint)(db, &H100).Elevation, 6)
        ' NORTH is not one of the items taken, so the call gives nil and point 101 keeps its drawn
        ' 0.
        Assert.Equal("nil", Lisp("(ceAddSurfaceToPointRelationship #140 #101 ""NORTH"")"))
        Assert.Equal(0, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub ASurfaceReferenceItemTakesTheSurfaceElevationAtItsPlanPoint()
        Open(Ground)
        Dim surface = CivilEssentials.ceApp.AeccCOMApp.ActiveDocument.HandleToObject("140")
        ' Built straight from the COM surface and a plan point, with ELEV as the item taken.
        Dim reference As New CivilEssentials.Reference_ItemXYZ(surface, New Autodesk.AutoCAD.Geometry.Point2d(20, 30), "ELEV")
        ' z = 100 + x/10 at (20,30)
        Assert.Equal({20.0, 30.0, 102.0}, {reference.X, reference.y, Math.Round(reference.Z, 6)})
        ' The reference reports the surface's handle, a text naming the surface, and an XML node
        ' holding the handle for storage.
        Assert.Equal("140", reference.ItemHandle)
        Assert.Equal("Reference=Reference::Surface=EG", reference.ToString)
        Assert.Contains("<HANDLE>140</HANDLE>", reference.XMLNodeDefinition.OuterXml)
    End Sub

    <Fact>
    Public Sub FeatureLineReferenceAppliesTheSlopeToTheOffsetFromItInPlan()
        Dim db As Database = Open(Ground)
        ' Point 101 at (35,55) against the line from (10,50) to (90,50): station 35 - 10 = 25 and
        ' offset 55 - 50 = 5.
        Assert.Equal("""101-ELEV""", Lisp("(ceAddFeatureLineToPointSlopeAndDeltaRelationship #150 #101 0.1 1)"))
        ' 5 off the line at station 25: 10 + 5 x 0.1 + 1
        Assert.Equal(11.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        ' The station found is stored with the definition.
        Assert.Contains("(""reference station"" 25.0)", Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
    End Sub

    <Fact>
    Public Sub ASlopedFeatureLineReferenceIsTakenAtItsPointClosestInPlan()
        ' The line now rises from 0 to 80 over its 80 units, so it stands at 25 at station 25; the
        ' plan position is unchanged, only the elevation read there differs.
        Dim db As Database = Open(Ground.Replace("10,50,10; 90,50,10", "10,50,0; 90,50,80"))
        Assert.Equal("""101-ELEV""", Lisp("(ceAddFeatureLineToPointSlopeAndDeltaRelationship #150 #101 0.1 1)"))
        ' 5 off the line at station 25, where it is at 25: 25 + 5 x 0.1 + 1
        Assert.Equal(26.5, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        Assert.Contains("(""reference station"" 25.0)", Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
    End Sub

    <Fact>
    Public Sub FeatureLineLabelsKeepTheirPointsAndAddOnesForNewFeaturePoints()
        Dim db As Database = Open(Ground)
        ' Labels are points described FL, which is how the helper below finds them; ALLPOINT
        ' labels each feature point, two at first.
        Assert.Equal("""150_FEATURELINELABEL""", Lisp("(ceAddFeatureLineLabelRelationship #150 """" """" ""FL"" ""ALLPOINT"" 0)"))
        ' Re-evaluated on each call, so the list reflects points added or erased since.
        Dim labels = Function() db.AllObjects.OfType(Of CogoPoint)().Where(Function(p) Not p.IsErased AndAlso p.RawDescription = "FL").ToList()
        Assert.Equal(2, labels().Count)
        ' Kept to show the existing label survives the update instead of being replaced.
        Dim first As ObjectId = labels()(0).ObjectId
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' A new elevation point at (50,50) gives the line a third feature point at 12.
            DirectCast(tr.GetObject(db.TryGetObjectId(&H150), OpenMode.ForWrite), FeatureLine).InsertElevationPoint(New Autodesk.AutoCAD.Geometry.Point3d(50, 50, 12))
            tr.Commit()
        End Using
        Lisp("(ceUpdateAllRelationships)")
        ' After updating all relationships, the three labels ordered by x are at 10, 12 and 10.
        Assert.Equal({10.0, 12.0, 10.0}, labels().OrderBy(Function(p) p.Location.X).Select(Function(p) p.Elevation).ToArray())
        Assert.False(first.IsErased)
    End Sub

    <Fact>
    Public Sub SuspendingDropsEditsButSuspendingProcessingOnlyKeepsThem()
        Dim db As Database = Open()
        ' Adding sets point 101 to 100 + 0 + 1 = 101.
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0 1)")
        Command("CE_Add_Event")
        Command("CE_Suspend_Event")
        SetElevation(db, &H100, 70)
        ' With the event suspended the edit to 70 is dropped, so restarting leaves 101 unchanged.
        Command("CE_Restart_Event")
        Assert.Equal(101, Item(Of CogoPoint)(db, &H101).Elevation, 6)

        ' With only processing suspended the edit to 60 waits, and restarting carries it over: 60
        ' + 1 = 61.
        Command("CE_Suspend_Process_Event")
        SetElevation(db, &H100, 60)
        Assert.Equal(101, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        Command("CE_Restart_Event")
        Assert.Equal(61, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub CircularRelationshipsAreNotAppliedAndDoNotHoldUpLaterEdits()
        Dim db As Database = Open()
        ' Points 100 and 101 each reference the other; 107 to 108 is independent of them.
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0 1)")
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #101 #100 0 -1)")
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #107 #108 0 1)")
        Command("CE_Add_Event")
        ' The edit to 100 would run round the loop, so it is not applied and 101 keeps the 101 set
        ' when it was added; clearing the queue drops what is left.
        SetElevation(db, &H100, 10)
        Command("ce_Clear_Reactor_Queue")
        Assert.Equal(101, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        ' an edit elsewhere is still carried to its target
        SetElevation(db, &H107, 20)
        ' No restart is needed for the independent pair: 20 + 1 = 21 arrives at once.
        Assert.Equal(21, Item(Of CogoPoint)(db, &H108).Elevation, 6)
    End Sub

    <Fact>
    Public Sub AReferenceEditedTogetherWithItsTargetIsNotTakenForCircular()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0 1)")
        Lisp("(ceAddPointToBlockSlopeAndDeltaRelationship #101 #113 ""ELEV"" 0 1)")
        Command("CE_Add_Event")
        ' both points edited in one transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            DirectCast(tr.GetObject(db.TryGetObjectId(&H100), OpenMode.ForWrite), CogoPoint).Elevation = 10
            DirectCast(tr.GetObject(db.TryGetObjectId(&H101), OpenMode.ForWrite), CogoPoint).Elevation = 70
            tr.Commit()
        End Using
        ' Point 101 was edited in the same transaction as its reference, which must not be taken
        ' for a loop, and the queue ends empty.
        Assert.Equal(0, CivilEssentials.Global_Relationship.myReactorQueue.Count)
        ' Point 101 follows 100 over its own edit, 10 + 1 = 11, and the block follows 101: 11 + 0
        ' + 1 = 12 at two decimals.
        Assert.Equal(11, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        Assert.Equal("12.00", Item(Of AttributeReference)(db, &H114).TextString)
    End Sub

    <Fact>
    Public Sub ErasingTheReferenceDeletesItsRelationships()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        Command("CE_Add_Event")
        ' Erasing the reference with auto-update on removes the relationship: point 101 keeps no
        ' update key and the info reports the key as missing.
        EraseObject(db, &H100)
        Command("CE_Restart_Event")
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""update"" #101)"))
        Assert.Equal("""Relationship is Broken / Doesn't Exist """, Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
    End Sub

    <Fact>
    Public Sub ChangingSlopeAndDeltaRewritesTheDefinitionAndUpdatesTheTarget()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        ' The call returns nil even when it succeeds, so the change is checked by its effect: 100
        ' + 50 x 0.1 - 1 = 104.
        Assert.Equal("nil", Lisp("(NETChangeRelationshipSlopeAndDelta ""101-ELEV"" 0.1 -1)"))
        Assert.Equal(104, Item(Of CogoPoint)(db, &H101).Elevation, 6)
        ' An unknown key and a missing delta are both refused, leaving the definition at 0.1 and
        ' -1, the delta printed as a real.
        Assert.Equal("nil", Lisp("(NETChangeRelationshipSlopeAndDelta ""NOKEY"" 0.1 -1)"))
        Assert.Equal("nil", Lisp("(NETChangeRelationshipSlopeAndDelta ""101-ELEV"" 0.1)"))
        Assert.Contains("(""slope"" 0.1) (""delta"" -1.0)", Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
    End Sub

    <Fact>
    Public Sub DeletingAllRelationshipsRemovesTheirDictionaries()
        Dim db As Database = Open()
        Lisp("(ceAddBlockToBlockSlopeAndDeltaRelationship #111 ""ELEV"" #113 ""ELEV"" 0.01 1)")
        ' Block 113 is the target, so the key is 113-ELEV; Trim strips the list parentheses.
        Assert.Equal("""113-ELEV""", Lisp("(NETGetListOfRelationshipKeys ""both"" #111)").Trim("("c, ")"c))
        Dim dictionary As ObjectId
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The dictionary's id is taken before deleting so its erased state can be checked
            ' afterwards.
            dictionary = DirectCast(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary).GetAt("ceRelationship")
        End Using
        Lisp("(ceDeleteAllRelationships)")
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #111)"))
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim nod As DBDictionary = DirectCast(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
            ' Deleting all removes each of the three dictionaries from the named objects
            ' dictionary.
            Assert.False(nod.Contains("ceRelationship") Or nod.Contains("ceUpdate") Or nod.Contains("ceReference"))
        End Using
        ' the removed dictionary is erased, not left in the drawing without an owner
        Assert.True(dictionary.IsErased)
    End Sub

    <Fact>
    Public Sub DiagnoseDialogListsTheRelationshipsOfAPickAndDeletesOne()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        ' Picks point 101, prints the dialog's contents, deletes the relationship from the update
        ' grid and closes.
        Dim shown As String = Command("CEShowRelationship", "101", "@show", "@click cmdDeleteUpdate", "@click cmdClose")
        Assert.Contains("dvUpdate (DataGridView): 1 rows: 101-ELEV", shown)
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""both"" #101)"))
    End Sub

    <Fact>
    Public Sub TheEditDialogWaitsForANumberForTheSlope()
        Dim db As Database = Open()
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0.02 0.5)")
        ' abc is not a number, so OK must leave the dialog waiting without an error; the 3 typed
        ' next is stored as a slope of 0.03.
        Dim shown As String = Command("CEShowRelationship", "101", "@click cmdEdit2", "@set txtSlope abc", "@click cmdOk",
                                      "@set txtSlope 3", "@click cmdOk", "@click cmdClose")
        Assert.DoesNotContain("; error:", shown)
        Assert.Contains("(""slope"" 0.03) (""delta"" 0.5)", Lisp("(NETGetRelationshipInfo ""101-ELEV"")"))
        ' 100 + 50 x 0.03 + 0.5
        Assert.Equal(102, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub

    <Fact>
    Public Sub EscapeAtTheDiagnosePickEndsTheCommand()
        Open()
        ' Run on a task with a 10 second limit, so a command that keeps prompting after Escape
        ' fails the test instead of hanging it.
        Dim run = Threading.Tasks.Task.Run(Function() Command("CEShowRelationship", "*cancel*"))
        Assert.True(run.Wait(10000), "the pick was asked again after Escape")
    End Sub

    <Fact>
    Public Sub RelationshipManagerStopsAtTheLicenceButItsFormListsAPickedBlocksAttributes()
        Open()
        ' the licence stand-in refuses: the licence message is shown and the manager is not
        Dim shown As String = Command("ce_RelationshipManager", "@show", "@click OK")
        Assert.Contains("Civil Essentials License", shown)
        Assert.DoesNotContain("frmRelationship", shown)
        ' The form is opened directly; with reference choice 1 selected, the pick reads block 111
        ' from the input and lists its one attribute.
        Using form As New CivilEssentials.frmRelationship
            form.Show()
            form.cboReference.SelectedIndex = 1
            StandIn.CommandLine.SetInput(New StringReader("111" & vbLf))
            form.cmdSelectBlock.PerformClick()
            Assert.Equal({"ELEV"}, form.lstRefAttributes.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PickingAnotherBlockReplacesTheAttributeList()
        Open()
        Using form As New CivilEssentials.frmRelationship
            form.Show()
            form.cboReference.SelectedIndex = 1
            ' Two picks, 111 then 113, each with one ELEV attribute; a single entry shows the
            ' second pick replaced the list instead of adding to it.
            StandIn.CommandLine.SetInput(New StringReader("111" & vbLf & "113" & vbLf))
            form.cmdSelectBlock.PerformClick()
            form.cmdSelectBlock.PerformClick()
            Assert.Equal({"ELEV"}, form.lstRefAttributes.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ReactorLookupTakesTheNameFromTheSecondArgumentAndAddsAnUnknownOneEnabled()
        NewReactorFile()
        ' The first argument is not taken as the name; NewReactor, unknown to the empty file, is
        ' added with an empty description and enabled.
        Assert.Equal("(""NewReactor"" """" T)", Lisp("(NET_GetReactorToTrack ""ignored"" ""NewReactor"")"))
        ' A trailing extra argument is accepted and the reactor is switched off.
        Assert.Equal("""Success""", Lisp("(NET_SetReactorsEnabledStatus ""NewReactor"" nil ""dangling"")"))
        Assert.Equal("(""NewReactor"" """" nil)", Lisp("(NET_GetReactorToTrack nil ""NewReactor"")"))
    End Sub

    <Fact>
    Public Sub ErasingAFeatureLineReferenceDeletesItsRelationships()
        Dim db As Database = Open(Ground)
        Lisp("(ceAddFeatureLineToPointSlopeAndDeltaRelationship #150 #101 0.1 1)")
        Command("CE_Add_Event")
        ' Erasing the feature line with auto-update on removes its relationship, leaving point 101
        ' with no update key.
        EraseObject(db, &H150)
        Command("CE_Restart_Event")
        Assert.Equal("nil", Lisp("(NETGetListOfRelationshipKeys ""update"" #101)"))
    End Sub

    <Fact>
    Public Sub AnUnreadableReactorFileTakesANewStatusInsteadOfFailing()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "reactors_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        ' The tracker's file, beside the opened drawing, holds text that is not XML.
        IO.File.WriteAllText(Path.Combine(folder, CivilEssentials.ReactorTracker.XMLFileName), "not xml")
        IO.File.WriteAllText(Path.Combine(folder, "drawing.dwg"), Drawing)
        AcApp.DocumentManager.Open(Path.Combine(folder, "drawing.dwg"))
        ' Clearing the loaded state makes the next tracker call load its information again.
        CivilEssentials.ReactorTracker.ReactorInfo = Nothing
        CivilEssentials.ReactorTracker.IsLoaded = False
        ' Instead of failing, the call starts a fresh status: InvertLabels with an empty
        ' description, disabled.
        Assert.Equal("""Success""", Lisp("(NET_SetReactorsEnabledStatus ""InvertLabels"" nil)"))
        Assert.Equal("(""InvertLabels"" """" nil)", Lisp("(NET_GetReactorToTrack nil ""InvertLabels"")"))
    End Sub

    <Fact>
    Public Sub AFailedSurfaceRelationshipLeavesTheAutoUpdateOn()
        ' the feature line lies off the surface, so no elevation can be taken for it
        Dim db As Database = Open(Ground.Replace("10,50,10; 90,50,10", "110,50,10; 190,50,10"))
        ' The surface spans x 0 to 100 and the line x 110 to 190, so the relationship is refused
        ' with nil.
        Assert.Equal("nil", Lisp("(ceAddSurfaceToFeatureLineRelationship #140 #150 0.0)"))
        Lisp("(ceAddPointToPointSlopeAndDeltaRelationship #100 #101 0 1)")
        Command("CE_Add_Event")
        ' Auto-update must still work after the refusal: 20 + 0 + 1 = 21.
        SetElevation(db, &H100, 20)
        Command("ce_Clear_Reactor_Queue")
        Assert.Equal(21, Item(Of CogoPoint)(db, &H101).Elevation, 6)
    End Sub
End Class
