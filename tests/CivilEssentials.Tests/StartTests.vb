' Exercises the plug-in as the start program's host loads it, calling LISP functions by their text
' and commands by name. Each test opens a new drawing through NewDrawing, which also routes the
' command line's output to this instance's writer and queues answers for later prompts and
' dialogs. The Host and the plug-in's static state are loaded only once and shared by every test
' in the class. Because of that sharing, links and debug settings made in one test can still be
' there in the next, so tests that change debug globals put them back at the end. Checks read the
' drawing, files on disk and the captured output.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports HostStart
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The plug-in as the start program loads it: Initialize and the link commands, COGO points from LISP, and the file,
''' INI, dialog and debug helpers for LISP, each called by name through the start program's host.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' Shared so that the assembly is loaded, and Initialize runs, once per process, while xUnit
    ''' still builds a new instance of the class for each test.
    ''' </summary>
    Private Shared host As Host
    ''' <summary>
    ''' One writer per instance, so each test's Assert.Contains sees only the messages that test
    ''' produced.
    ''' </summary>
    Private ReadOnly output As New StringWriter()

    ''' <summary>A new empty drawing, the plug-in loaded once, and the next input lines for its prompts.</summary>
    Private Function NewDrawing(ParamArray input As String()) As Database
        ' Output and input are set before the drawing is added and before the plug-in loads, so
        ' any prompt raised from then on reads these lines; each array element becomes one line of
        ' input.
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        ' Adding a document makes it the active one, whose database is returned at the end.
        AcApp.DocumentManager.Add("")
        ' The plug-in loads only on the first call; later calls reuse it, keeping m_linkManager
        ' and m_entitiesToUpdate alive across tests.
        If host Is Nothing Then
            host = New Host()
            host.Load(GetType(Initialization).Assembly)
        End If
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>
    ''' Prints the host's result in LISP form, so strings come back quoted, for example "B" as
    ''' """B""", with nil as "nil", T as "T" and integers as plain digits.
    ''' </summary>
    Private Function Lisp(text As String) As String
        Return HostStart.Lisp.Print(host.CallLisp(text))
    End Function

    <Fact>
    Public Sub Links_saved_with_the_drawing_are_loaded_and_a_changed_parent_is_queued()
        Dim db = NewDrawing()
        Dim parent = LinkedLine(db)
        ' saving writes the links of the plug-in's link manager into the drawing (BeginSave)
        Dim drawingFile = Path.Combine(Path.GetTempPath(), "links_" & Guid.NewGuid().ToString("N") & ".dwg")
        db.SaveAs(drawingFile, DwgVersion.Current)

        AcApp.DocumentManager.Open(drawingFile)
        ' A reopened drawing gives its objects new ObjectIds, so the command must reload the
        ' links, and the test finds the parent again by its handle, which survives the save.
        host.RunCommand("C3DRLOADLINKS")
        Dim reopened = AcApp.DocumentManager.MdiActiveDocument.Database
        Dim parentAgain = reopened.TryGetObjectId(parent.Handle.Value)
        Assert.True(Initialization.m_linkManager.Contains(parentAgain))

        ' Changing the reloaded parent must queue it for update, which shows the reloaded link is
        ' live and not just listed.
        Touch(parentAgain)
        Assert.True(Initialization.m_entitiesToUpdate.Contains(parentAgain))
    End Sub

    ''' <summary>A line linked to a text as its label, in the plug-in's link manager; returns the line.</summary>
    Private Shared Function LinkedLine(db As Database) As ObjectId
        Dim parent, child As ObjectId
        ' Both entities are committed before CreateLink, so the link refers to objects already in
        ' the database.
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.ModelSpaceId, OpenMode.ForWrite), BlockTableRecord)
            parent = ms.AppendEntity(New Line(New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0), New Autodesk.AutoCAD.Geometry.Point3d(1, 0, 0)))
            child = ms.AppendEntity(New MText())
            tr.Commit()
        End Using
        ' The label and the child are the same MText.
        Initialization.m_linkManager.CreateLink(New PipeInterferenceLinkedItem With {.Type = LinkedItem.LinkType.PipeInterferenceLabel, .ParentObjId = parent, .ChildObjId = child, .LabelObjectId = child})
        Return parent
    End Function

    <Fact>
    Public Sub Turning_links_off_keeps_the_links_made_so_far()
        Dim parent = LinkedLine(NewDrawing())
        ' The command must stop link handling without clearing the links already in the manager.
        host.RunCommand("C3DRTurnOffLinks")
        Assert.True(Initialization.m_linkManager.Contains(parent))
    End Sub

    <Fact>
    Public Sub Links_made_in_a_drawing_stay_when_another_drawing_is_active_and_saved_with_their_own_drawing()
        Dim db = NewDrawing()
        Dim doc = AcApp.DocumentManager.MdiActiveDocument
        Dim parent = LinkedLine(db)
        ' Makes a second drawing active, so db is saved while it is not the active document.
        NewDrawing()
        ' saved while the other drawing is active
        Dim drawingFile = Path.Combine(Path.GetTempPath(), "links_" & Guid.NewGuid().ToString("N") & ".dwg")
        db.SaveAs(drawingFile, DwgVersion.Current)
        AcApp.DocumentManager.MdiActiveDocument = doc
        Assert.True(Initialization.m_linkManager.Contains(parent))

        ' Opening the saved file must read its links back, and the lookup goes by handle because
        ' the ObjectId changes.
        Dim reopened = AcApp.DocumentManager.Open(drawingFile).Database
        Assert.True(Initialization.m_linkManager.Contains(reopened.TryGetObjectId(parent.Handle.Value)))
    End Sub

    ''' <summary>
    ''' Moving the end point from (1,0,0) to (2,0,0) under a committed write transaction raises the
    ''' modification that the link code watches.
    ''' </summary>
    Private Shared Sub Touch(id As ObjectId)
        Using tr = id.Database.TransactionManager.StartTransaction()
            CType(tr.GetObject(id, OpenMode.ForWrite), Line).EndPoint = New Autodesk.AutoCAD.Geometry.Point3d(2, 0, 0)
            tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub Points_from_LISP_land_in_their_group_with_description_and_elevation()
        Dim db = NewDrawing()
        ' on the empty drawing, no label style named: the first one, "Standard"
        Lisp("(CE_Create_Multiple_AeccPoint_Without_Description ""Shots"" """" ((1.0 2.0 3.0) (4.0 5.0 6.0)))")
        Assert.Equal("3", Lisp("(CE_Create_AeccPoint2 10.0 20.0 ""Trees"" """" ""CivilEssentials"" 5.5 ""OAK"")"))
        ' The integer arguments 40 and 7 are accepted where reals are expected.
        Assert.Equal("4", Lisp("(CE_Create_AeccPoint 30.0 40 ""Trees"" """" 7 ""ELM"")"))
        ' Points are sorted by number, so index 2 is point 3 (OAK at Z 5.5) and index 3 is point 4
        ' (Y 40).
        Dim points = db.AllObjects.OfType(Of CogoPoint)().OrderBy(Function(p) p.PointNumber).ToList()
        Assert.Equal(4, points.Count)
        Assert.Equal("OAK", points(2).RawDescription)
        Assert.Equal(5.5, points(2).Location.Z)
        Assert.Equal(40.0, points(3).Location.Y)
        Dim groups = db.AllObjects.OfType(Of PointGroup)().ToDictionary(Function(g) g.Name)
        Assert.Equal("3-4", groups("Trees").IncludeNumbers)
        Assert.Equal("1-2", groups("Shots").IncludeNumbers)
    End Sub

    <Fact>
    Public Sub A_new_point_number_enters_the_group_number_list_once_and_in_order()
        ' before a range, joined to a single number and the range after it, and a range grown next to an open bound
        Assert.Equal("2,5-7,10", cePoint.AddPointNumberToRange("5-7,10", 2))
        Assert.Equal("4-7", cePoint.AddPointNumberToRange("5,6-7", 4))
        Assert.Equal("1-3,>10", cePoint.AddPointNumberToRange("1-2,>10", 3))
    End Sub

    <Fact>
    Public Sub A_point_argument_of_the_wrong_type_prints_the_error_and_returns_0()
        NewDrawing()
        ' A string where a number belongs, or a call with too few arguments, prints a LISP-style
        ' error and returns 0 rather than throwing.
        Assert.Equal("0", Lisp("(CE_Create_AeccPoint2 ""ten"" 20.0 ""Trees"" """" ""CivilEssentials"" 5.5 ""OAK"")"))
        Assert.Equal("0", Lisp("(CE_Create_AeccPoint2 10.0 20.0 ""Trees"")"))
        Assert.Contains("; error: bad argument type: numberp: ten", output.ToString())
        Assert.Contains("; error: too few arguments", output.ToString())
    End Sub

    <Fact>
    Public Sub INI_values_are_written_read_and_defaulted()
        NewDrawing()
        Dim ini = Path.Combine(Path.GetTempPath(), "ce_" & Guid.NewGuid().ToString("N") & ".ini")
        ' SetIni returns the INI path as a LISP string. GetIni returns the stored value, or its
        ' fourth argument when the key is missing. A SetIni call without a value returns nil.
        Assert.Equal("""" & ini & """", Lisp($"(CE_SetIni ""Survey"" ""Crew"" ""B"" ""{ini}"")"))
        Assert.Equal("""B""", Lisp($"(CE_GetIni ""Survey"" ""Crew"" ""{ini}"")"))
        Assert.Equal("""none""", Lisp($"(CE_GetIni ""Survey"" ""Chief"" ""{ini}"" ""none"")"))
        Assert.Equal("nil", Lisp($"(CE_SetIni ""Survey"" ""Crew"" ""{ini}"")"))
    End Sub

    <Fact>
    Public Sub Folders_and_files_are_made_copied_and_deleted()
        NewDrawing()
        Dim dir = Path.Combine(Path.GetTempPath(), "ce_" & Guid.NewGuid().ToString("N"))
        ' MkDir returns the path when it creates the folder and nil when the folder already
        ' exists. Copy returns T on success.
        Assert.Equal("""" & dir & """", Lisp($"(CE_MkDir ""{dir}"")"))
        Assert.Equal("nil", Lisp($"(CE_MkDir ""{dir}"")"))
        File.WriteAllText(Path.Combine(dir, "a.txt"), "x")
        Assert.Equal("T", Lisp($"(CE_Copy ""{Path.Combine(dir, "a.txt")}"" ""{Path.Combine(dir, "b.txt")}"")"))
        Assert.True(File.Exists(Path.Combine(dir, "b.txt")))
        Lisp($"(CE_Delete ""{Path.Combine(dir, "a.txt")}"")")
        Assert.False(File.Exists(Path.Combine(dir, "a.txt")))
    End Sub

    <Fact>
    Public Sub A_3D_polyline_from_LISP_is_drawn_in_model_space()
        Dim db = NewDrawing()
        ' The vertices (0,0,0), (10,0,1) and (10,10,2) give two segments, each sqrt(10²+1²) =
        ' sqrt(101), so the length is 2·sqrt(101) ≈ 20.0998.
        Lisp("(CE_Create_Pline 0.0 0.0 0.0 10.0 0.0 1.0 10.0 10.0 2.0)")
        Dim pline = db.AllObjects.OfType(Of Polyline3d)().Single()
        Assert.Equal(db.ModelSpaceId, pline.OwnerId)
        Assert.Equal(2 * Math.Sqrt(101), pline.Length, 6)
        ' Two numbers do not make a full vertex, and the call returns 0.
        Assert.Equal("0", Lisp("(CE_Create_Pline 0.0 1.0)"))
    End Sub

    <Fact>
    Public Sub The_READMEs_drawing_example_gives_its_3D_polyline_vertices_to_a_feature_line()
        NewDrawing()
        Dim file = Path.Combine(Path.GetTempPath(), "readme_" & Guid.NewGuid().ToString("N") & ".dwg")
        ' The drawing is written in the start program's text format, each record headed by its
        ' type and handle. The polyline's two vertices are sqrt(101) apart in 3D.
        IO.File.WriteAllText(file, "LayerTableRecord 100" & vbLf & "  Name = Roads" & vbLf & "Polyline3d 101" & vbLf & "  Layer = Roads" & vbLf &
            "PolylineVertex3d" & vbLf & "  Position = 0,0,0" & vbLf & "PolylineVertex3d" & vbLf & "  Position = 10,0,1" & vbLf &
            "Site 110" & vbLf & "  Name = Subdivision" & vbLf & "FeatureLineStyle 111" & vbLf & "  Name = Curb" & vbLf)
        AcApp.DocumentManager.Open(file)
        ' #101 passes the polyline by its handle; the site and the feature line style are named.
        Lisp("(cet_addfrompolyline #101 ""Subdivision"" ""Curb"")")
        Dim line = AcApp.DocumentManager.MdiActiveDocument.Database.AllObjects.OfType(Of FeatureLine)().Single()
        Assert.Equal(Math.Sqrt(101), line.Length3D, 6)
    End Sub

    <Fact>
    Public Sub A_point_prompt_goes_on_while_a_tooltip_is_set()
        ' The lines run as typed at the command line: set the tooltip, start the command, answer
        ' its point prompt with 200,200 and clear the tooltip. The prompt must still accept the
        ' point while the tooltip is set.
        Dim db = NewDrawing("(CE_SetTooltip ""Legend corner"")", "BlockLegendManual", "200,200", "(CE_ClearTooltip)")
        host.Run()
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(200, 200, 0), db.AllObjects.OfType(Of Table)().Single().Position)
    End Sub

    <Fact>
    Public Sub The_list_box_returns_the_picked_item()
        ' Each dialog uses two lines: selecting index 1 (zero-based) picks "B" in the first
        ' dialog, and index 2 picks "C" in the second.
        NewDrawing("@select ListBox1 1", "@click cmdOK", "@select ListBox1 2", "@click cmdOK")
        Assert.Equal("""B""", Lisp("(CE_ListBox ""Pick"" ""Items"" (""A"" ""B"" ""C"") ""A"")"))
        Assert.Equal("""C""", Lisp("(CE_ComboList ""Pick"" ""Items"" (""A"" ""B"" ""C"") ""A"")"))
    End Sub

    <Fact>
    Public Sub About_boxes_list_the_plug_in_file_with_its_date()
        ' "@show" prints each about box's contents to the output and "@close cancel" closes it;
        ' one pair is used per call.
        NewDrawing("@show", "@close cancel", "@show", "@close cancel")
        Dim dll = GetType(Initialization).Assembly.Location
        ' The expected row is the plug-in DLL's path and its last write time, formatted by CStr in
        ' the current culture.
        Dim row = " | " & dll & ";" & CStr(File.GetLastWriteTime(dll))
        Lisp("(CE_frmAbout ""Civil Essentials"" (""Menu.lsp"" ""05/05/2024""))")
        Assert.Contains("Menu.lsp;05/05/2024" & row, output.ToString())
        output.GetStringBuilder().Clear()
        Lisp("(CE_frmAboutdealer ""Dealer"" (""Menu.lsp"" ""05/05/2024""))")
        Assert.Contains("Menu.lsp;05/05/2024" & row, output.ToString())
    End Sub

    <Fact>
    Public Sub Two_lines_intersect_at_their_crossing()
        NewDrawing()
        ' The diagonals of the 10 by 10 square cross at their midpoint (5,5,0).
        Assert.Equal("(5.0 5.0 0.0)", Lisp("(NET_Inters (0.0 0.0 0.0) (10.0 10.0 0.0) (0.0 10.0 0.0) (10.0 0.0 0.0))"))
    End Sub

    <Fact>
    Public Sub Sloped_lines_that_meet_intersect_though_their_two_results_differ_in_the_last_digit()
        NewDrawing()
        ' computed from each line, the meeting point differs by a few 1E-15 in Y and Z
        Assert.Equal("(11.7 18.35 9.9)", Lisp("(NET_Inters (4.1 18.8 13.8) (19.3 17.9 6.0) (7.2 3.3 2.9) (16.2 33.4 16.9))"))
    End Sub

    <Fact>
    Public Sub Debug_messages_go_to_the_log_at_or_below_the_level()
        NewDrawing()
        Dim log = Path.Combine(Path.GetTempPath(), "ce_" & Guid.NewGuid().ToString("N") & ".log")
        ' The log path is set before the settings call, and writing is then permitted explicitly.
        DebugProc.g_FileFullPath = log
        Lisp("(DebugSettingsSilent 2 T ""Test"" T T T)")
        DebugProc.g_FileWritePermit = True
        ' At level 2 a message of level 2 is written with the "Test" prefix, and one of level 3 is
        ' dropped.
        Lisp("(dddebug 2 ""kept"")")
        Lisp("(dddebug 3 ""dropped"")")
        Dim text = File.ReadAllText(log)
        Assert.Contains("Test: kept", text)
        Assert.DoesNotContain("dropped", text)
        ' Resets the shared statics so later tests do not log or filter by this level.
        DebugProc.g_FileWritePermit = False
        DebugProc.g_LevelGlobal = 0
    End Sub

    <Fact>
    Public Sub Debug_settings_wait_for_a_number_for_the_level()
        ' The dialog stays open after OK with "x" in the level box, then takes 3 on the second OK,
        ' without printing an error.
        NewDrawing("@set cmbB_DebugLevel x", "@click btn_OK", "@set cmbB_DebugLevel 3", "@click btn_OK")
        Lisp("(DebugDialogBoxSettings)")
        Assert.DoesNotContain("; error:", output.ToString())
        Assert.Equal(3, DebugProc.g_LevelGlobal)
        DebugProc.g_LevelGlobal = 0
    End Sub
End Class
