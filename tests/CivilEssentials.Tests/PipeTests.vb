' Runs the plug-in's pipe network jobs against hand-made drawings. Most use the Storm network:
' manholes MH1 to MH3 joined by 300 mm pipes P1 and P2, each falling at 1%. Open writes a drawing
' to a unique temp file, queues scripted dialog and prompt lines, and loads the plug-in into one
' shared host; Lisp calls registered functions through that host. Editor shows the pipe editor
' modally and runs a test's action from a timer once the form has loaded. ExcelDialog and Exported
' drive the Excel form to a worksheet that starts at row 16; Workbook and FileDialogAnswer prepare
' its files and answer its file dialogs.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials
Imports StandIn
Imports Xunit
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The pipe network jobs: creating networks and catch basins, the pipe editor, Excel export and the pipe and
''' structure API, each run through the plug-in's own classes and forms on a hand-made drawing, with dialog actions
''' and prompt answers fed through the start program's command line.
''' </summary>
Public Class PipeTests
    ''' <summary>
    ''' Shared, so the plug-in is loaded once for all tests of the class.
    ''' </summary>
    Private Shared host As HostStart.Host
    ''' <summary>
    ''' Holds what the command line prints during this test; each test gets its own instance.
    ''' </summary>
    Private ReadOnly output As New StringWriter()

    ''' <summary>A network "Storm" of three structures and two pipes (parts of the stand-in's catalogue, which the drawing gets on first use).</summary>
    Private Const Storm As String =
"Network 100
  Name = Storm
Structure 101
  Name = MH1
  NetworkId = #100
  Location = 0,0,100
  RimElevation = 100
  SumpElevation = 96
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Structure 102
  Name = MH2
  NetworkId = #100
  Location = 50,0,99
  RimElevation = 99
  SumpElevation = 95.5
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Structure 103
  Name = MH3
  NetworkId = #100
  Location = 100,0,98
  RimElevation = 98
  SumpElevation = 95
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 110
  Name = P1
  NetworkId = #100
  StartPoint = 0,0,97.15
  EndPoint = 50,0,96.65
  StartStructureId = #101
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
Pipe 111
  Name = P2
  NetworkId = #100
  StartPoint = 50,0,96.55
  EndPoint = 100,0,96.05
  StartStructureId = #102
  EndStructureId = #103
  SizeName = 300 mm Concrete Pipe
"

    ''' <summary>Opens a hand-made drawing in the plug-in's session, with the command line's next input lines.</summary>
    Private Function Open(drawing As String, ParamArray input As String()) As Database
        ' A new file name on each call, so no drawing from an earlier test is opened again.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".dwg")
        File.WriteAllText(path, drawing)
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        ' The opened drawing becomes the active document that the plug-in and the Lisp calls act
        ' on.
        AcApp.DocumentManager.Open(path)
        If host Is Nothing Then
            host = New HostStart.Host()
            ' Any type of the plug-in serves to find its assembly.
            host.Load(GetType(CreateNetworks).Assembly)
        End If
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>Calls a LISP function as the start program does for "(NAME arg ...)" and prints its result.</summary>
    Private Shared Function Lisp(text As String) As String
        ' The host parses and calls the text, and the result is printed in LISP form; a string,
        ' for example, comes back quoted.
        Return HostStart.Lisp.Print(host.CallLisp(text))
    End Function

    Private Shared Function Parts(Of T As Part)(db As Database) As List(Of T)
        ' Sorted by name, so index 0 is P1 or MH1, index 1 is P2 or MH2, and so on.
        Return db.AllObjects.OfType(Of T)().Where(Function(p) Not p.IsErased).OrderBy(Function(p) p.Name).ToList()
    End Function

    <Fact>
    Public Sub CreateNetworkBuildsStructuresAndPipesFromTheListsWithTheChosenParts()
        ' An empty drawing; the lines answer the part family dialog that the job opens.
        Dim db = Open("", "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@click cmdOk")
        ' B lies 40 east and 30 north of A.
        Dim structs As New List(Of StructureInformation) From {
            New StructureInformation With {.Name = "A", .dX = 0, .dY = 0, .Rim = 100, .Sump = 97},
            New StructureInformation With {.Name = "B", .dX = 40, .dY = 30, .Rim = 99, .Sump = 96}}
        Dim pipes As New List(Of PipeInformation) From {
            New PipeInformation With {.Name = "AB", .MH_Start = "A", .MH_End = "B", .PipeSize = 0.375, .InvStart = 97.5, .InvEnd = 97, .Roughness = 0.013}}
        CreateNetworks.CreateNetwork("New Storm", structs, pipes, "")
        Dim net = db.AllObjects.OfType(Of Network)().Single()
        Assert.Equal("New Storm", net.Name)
        Dim p = Parts(Of Pipe)(db).Single()
        Assert.Equal("AB", p.Name)
        Assert.Equal(0.375, p.InnerDiameterOrWidth, 6)
        Assert.Equal(97.5, p.StartInvert, 6)
        Assert.Equal(97.0, p.EndInvert, 6)
        ' √(40² + 30²) = 50.
        Assert.Equal(50.0, p.Length2D, 6)
        ' In name order A, B, so index 1 is B.
        Dim b = Parts(Of [Structure])(db)(1)
        Assert.Equal("B", b.Name)
        Assert.Equal(p.EndStructureId, b.ObjectId)
        Assert.Equal(96.0, b.SumpElevation)
        ' Measured below the pipe's invert at B: 97.0 − 96.0 = 1.0.
        Assert.Equal(1.0, b.SumpDepth, 6)
    End Sub

    ''' <summary>Opens the pipe editor on the given pipes as NET_PipeEditor does (modal), runs an action in it once it is up, then hides it.</summary>
    Private Shared Sub Editor(db As Database, action As Action(Of frmPipeEdit6), ParamArray pipes As Integer())
        Using frm As New frmPipeEdit6("")
            ' The selection is a ResultBuffer of ObjectIds built from the given handles.
            frm.SelectResultBuffer = New ResultBuffer(pipes.Select(Function(h) New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, db.GetObjectId(False, New Handle(h), 0))).ToArray())
            Dim loaded As Boolean
            ' Set by the form's Load, so the timer does nothing until the grid has been filled.
            AddHandler frm.Load, Sub() loaded = True
            ' Timer ticks run on the UI thread inside the modal loop; this lets the action reach
            ' the form while ShowModalDialog blocks.
            Using t As New Timer With {.Interval = 50}
                AddHandler t.Tick, Sub()
                                       If Not loaded Then Return
                                       ' Stopped first, so the action runs once even if it takes
                                       ' longer than a tick.
                                       t.Stop()
                                       action(frm)
                                       ' Hiding the modal form ends ShowModalDialog, and the test
                                       ' goes on.
                                       frm.Hide()
                                   End Sub
                t.Start()
                AcApp.ShowModalDialog(frm)
            End Using
        End Using
    End Sub

    Private Shared Function Row(frm As frmPipeEdit6, i As Integer) As PipeEdit.PipeEditTableRow
        ' The typed PipeEditTable row bound to grid row i, for reading the values it has worked
        ' out.
        Return CType(CType(frm.DataGridViewPipes.Rows(i).DataBoundItem, DataRowView).Row, PipeEdit.PipeEditTableRow)
    End Function

    <Fact>
    Public Sub PipeEditorTakesADiameterEdit()
        Dim db = Open(Storm)
        Editor(db, Sub(frm)
                       ' 0.375 in the diameter column maps to the 375 mm size of the same family.
                       frm.DataGridViewPipes.Rows(0).Cells(frm.pipeEditPipeDiameterValue.Index).Value = 0.375
                       frm.cmdOk.PerformClick()
                   End Sub, &H110)
        Assert.Equal("375 mm Concrete Pipe", Parts(Of Pipe)(db)(0).PartSizeName)
    End Sub

    <Fact>
    Public Sub PipeEditorRunListDeleteWithoutAHighlightedSavedSelectionDeletesNothing()
        ' The queued lines select the first pipe in the run dialog, save it as Run1, and press
        ' Load.
        Dim db = Open(Storm & "RegAppTableRecord 120" & vbLf & "  Name = runname" & vbLf,
                      "@select lstPipes 0", "@click cmdSaveSelection", "@set txtSavedSelectionName Run1", "@click cmdOk", "@click cmdLoad")
        ' Delete with nothing highlighted keeps the list open, and it is cancelled; then the run list is cancelled
        Dim buttons As New Queue(Of String)({"cmdDelete", "cmdCancel"})
        Dim shown As Boolean
        Dim saved As String() = Nothing
        ' Polls every 50 ms while the editor is modal.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The topmost visible load-selection dialog, if there is one.
                               Dim f = Application.OpenForms.OfType(Of frmPipeEdit4LoadSelection)().LastOrDefault(Function(x) x.Visible)
                               If f IsNot Nothing AndAlso buttons.Count > 0 Then
                                   shown = True
                                   ' Presses the next queued button on it: Delete first, then
                                   ' Cancel.
                                   CType(f.Controls(buttons.Dequeue()), Button).PerformClick()
                               ElseIf f Is Nothing AndAlso shown AndAlso saved Is Nothing Then
                                   Dim frm = Application.OpenForms.OfType(Of frmPipeEdit4SelectRun)().Last()
                                   saved = frm.Controls.Find("lstSavedSelection", True).OfType(Of ListBox)().Last().Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                                   frm.cmdCancel.PerformClick()
                               End If
                           End Sub
        t.Start()
        ' The editor's action only presses Load; everything else happens in the timer above.
        Editor(db, Sub(frm) frm.cmdLoad.PerformClick(), &H110)
        t.Dispose()
        ' Both buttons were pressed.
        Assert.Empty(buttons)
        ' Run1 survived Delete with nothing highlighted.
        Assert.Contains("Run1", saved)
    End Sub

    <Fact>
    Public Sub PipeEditorShowsTheSelectedPipesAndSavesAGridEditToTheDrawing()
        Dim db = Open(Storm)
        ' P2's start centre moves from 96.55 to 96.25, so its invert at MH2 moves from 96.40 to
        ' 96.10.
        Lisp("(CE_UpdatePipeInfo #111 ""STARTPOINT"" (50.0 0.0 96.25))") ' P2 lowered by 0.3 at MH2 before the editor opens
        Dim names As New List(Of String)
        Editor(db, Sub(frm)
                       names.AddRange(frm.DataGridViewPipes.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                       ' P1's start centre 97.15, less half of 0.3, gives invert 97.0.
                       Assert.Equal(97.0, Row(frm, 0).pipeEditStartInvert, 6)
                       ' (97.0 − 96.5) / 50 = 1%.
                       Assert.Equal(1.0, Row(frm, 0).pipeEditSlope, 6)
                       ' Column 2 is the start invert.
                       frm.DataGridViewPipes.Rows(0).Cells(2).Value = 97.2
                       frm.cmdOk.PerformClick()
                   End Sub, &H110, &H111)
        Assert.Equal({"P1", "P2"}, names)
        Dim p = Parts(Of Pipe)(db)
        Assert.Equal(97.2, p(0).StartInvert, 6)
        ' Stored as a fraction; with the slope held, the end lies at 97.2 − 0.5 = 96.7.
        Assert.Equal(0.01, p(0).Slope, 6)
        Assert.Equal(p(1).StartInvert - 0.9, Parts(Of [Structure])(db)(1).SumpElevation, 6) ' MH2 keeps its sump depth under P2
    End Sub
    <Fact>
    Public Sub PipeEditorGivesThePipeTheShownSlopeWhenTheEndInvertAtALargerStructureIsEdited()
        Dim db = Open(Storm.Replace("SumpElevation = 95.5" & vbLf & "  SizeName = 1200", "SumpElevation = 95.5" & vbLf & "  SizeName = 1500")) ' MH2 wider than MH1
        Dim slope As Double
        Editor(db, Sub(frm)
                       ' The projected end invert is lowered by 0.1 while the start is held.
                       frm.DataGridViewPipes.Rows(0).Cells(frm.EndinvertprojectedDataGridViewTextBoxColumn.Index).Value = Row(frm, 0).pipeEditEndInvertProjected - 0.1
                       slope = Row(frm, 0).pipeEditSlope
                       frm.cmdOk.PerformClick()
                   End Sub, &H110)
        Assert.True(slope > 1.1) ' the end at MH2 0.1 lower, the start held
        ' The grid shows percent; the pipe stores a fraction.
        Assert.Equal(slope / 100, Parts(Of Pipe)(db)(0).Slope, 6)
    End Sub
    <Fact>
    Public Sub PipeEditorKeepsTheObvertOverTheInvertWhenAProjectedInvertIsEdited()
        Dim db = Open(Storm)
        Dim rises As New List(Of Double)
        Editor(db, Sub(frm)
                       ' First the projected end invert is edited under the default hold, then the
                       ' projected start invert under Upstream.
                       frm.DataGridViewPipes.Rows(0).Cells(frm.EndinvertprojectedDataGridViewTextBoxColumn.Index).Value = Row(frm, 0).pipeEditEndInvertProjected - 0.1
                       rises.Add(Row(frm, 0).pipeEditEndObvert - Row(frm, 0).pipeEditEndInvert)
                       frm.PipeEdit.PipeEditTable.Settings_HoldGrade = "Upstream"
                       frm.DataGridViewPipes.Rows(0).Cells(frm.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Value = Row(frm, 0).pipeEditStartInvertProjected + 0.1
                       rises.Add(Row(frm, 0).pipeEditEndObvert - Row(frm, 0).pipeEditEndInvert)
                   End Sub, &H110)
        ' After both edits, the 300 mm pipe's obvert stays 0.3 above its invert.
        Assert.Equal({0.3, 0.3}, rises.Select(Function(r) Math.Round(r, 6)))
    End Sub
    <Fact>
    Public Sub PipeEditorTakesTheStructuresEndOfARisingDrawingPipeForTheDrop()
        Dim db = Open(Storm.Replace("EndPoint = 50,0,96.65", "EndPoint = 50,0,97.65")) ' P1 rises from MH1 to MH2
        Dim drop As Object = Nothing
        Editor(db, Sub(frm)
                       frm.TabControl1.SelectedIndex = 1 ' the structures tab works out the drops; P1 is not in the table, so it is read from the drawing
                       Dim mh2 = frm.DataGridViewStructures.Rows.Cast(Of DataGridViewRow)().First(Function(r) "MH2".Equals(r.Cells(frm.structureEditStartStructnameDGVTextBoxColumn.Index).Value))
                       ' The drop at MH2 between the incoming P1 and the outgoing P2.
                       drop = mh2.Cells(frm.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value
                   End Sub, &H111)
        Assert.Equal(1.1, CDbl(drop), 6) ' P1 ends at MH2 at 97.50, P2 starts there at 96.40
    End Sub
    <Fact>
    Public Sub PipeEditorShowsADropOfZeroAtAPipeEndWithoutAStructure()
        Dim db = Open(Storm.Replace("  StartStructureId = #101" & vbLf, "")) ' P1 starts at no structure
        Dim drops As Object() = Nothing
        Editor(db, Sub(frm)
                       frm.TabControl1.SelectedIndex = 1
                       Dim r = frm.DataGridViewStructures.Rows(0) ' P1's start: no structure, so no connected pipes
                       drops = {r.Cells(frm.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value, r.Cells(frm.structureEditStartStructDropDGVTextBoxColumn.Index).Value}
                   End Sub, &H110)
        Assert.Equal({0.0, 0.0}, drops.Select(Function(d) CDbl(d)))
    End Sub
    <Fact>
    Public Sub PipeApiMovesAPipeEndSetsGradeLinesAndWalksTheRun()
        Dim db = Open(Storm)
        ' End centre 96.85, less 0.15, makes P1's end invert 96.7; "1" reports success.
        Assert.Equal("1", Lisp("(CE_UpdatePipeInfo #110 ""ENDPOINT"" (50.0 0.0 96.85))"))
        ' Sets the HGL at MH2, which is carried onto P1's down end and P2's up end.
        Assert.Equal("""Success""", Lisp("(CE_SetStructureHGL #102 96.8)"))
        ' The list holds the start structure, then each pipe paired with its numbered end
        ' structure; here there is one pair.
        Assert.Equal("((""StartStructure"" <Entity name: 101>) (""Pipe1"" <Entity name: 110>) (""EndStructure1"" <Entity name: 102>))", Lisp("(ce_pipeSpanningDownStream ""MH1"")"))
        Dim p = Parts(Of Pipe)(db)
        Assert.Equal(96.7, p(0).EndInvert, 6)
        Assert.Equal(96.8, p(0).HydraulicGradeLineDown)
        Assert.Equal(96.8, p(1).HydraulicGradeLineUp)
        ' A structure handle is not a pipe, so the call returns "0".
        Assert.Equal("0", Lisp("(CE_UpdatePipeInfo #101 ""ENDPOINT"" (50.0 0.0 96.85))"))
    End Sub
    <Fact>
    Public Sub PipeSpanUpStreamNumbersEachPipeFlowingIntoTheStructure()
        ' MH2 takes P1 from MH1 and two pipes from open ends
        Open(Storm & "Pipe 112
  Name = P3
  NetworkId = #100
  StartPoint = 50,30,97.0
  EndPoint = 50,0,96.7
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
Pipe 113
  Name = P4
  NetworkId = #100
  StartPoint = 50,-30,97.0
  EndPoint = 50,0,96.7
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
")
        ' Upstream from MH2, P1 brings EndStructure1, MH1. P3 and P4 start at open ends, so only
        ' their pipes are numbered.
        Assert.Equal("((""StartStructure"" <Entity name: 102>) (""Pipe1"" <Entity name: 110>) (""EndStructure1"" <Entity name: 101>) (""Pipe2"" <Entity name: 112>) (""Pipe3"" <Entity name: 113>))", Lisp("(ce_pipeSpanningUpStream ""MH2"")"))
    End Sub

    <Fact>
    Public Sub ResizeBySwapPartTakesTheFamilySizeThatFitsAndKeepsTheInverts()
        Dim db = Open(Storm)
        ' 450 is the asked size in millimetres.
        Assert.Equal("1", Lisp("(CE_ResizeBySwapPart #110 450.0)"))
        Dim p = Parts(Of Pipe)(db)(0)
        Assert.Equal("450 mm Concrete Pipe", p.PartSizeName)
        ' The inverts stay where they were: P1's centres 97.15 and 96.65, less 0.15 each.
        Assert.Equal(97.0, p.StartInvert, 6)
        Assert.Equal(96.5, p.EndInvert, 6)
    End Sub

    <Fact>
    Public Sub CheckSumpsLowersOnlyASumpAboveThePipeInvert()
        ' MH2's sump moves up to 96.7, above P1's end invert of 96.5.
        Dim db = Open(Storm.Replace("SumpElevation = 95.5", "SumpElevation = 96.7"))
        Dim pipe = CType(db.GetObjectId(False, New Handle(&H110), 0).GetObject(OpenMode.ForRead), Pipe)
        PipeFunctions.CheckSumps(pipe)
        Dim s = Parts(Of [Structure])(db)
        ' MH1's sump of 96.0 already lies below P1's start invert of 97.0, so it stays.
        Assert.Equal(96.0, s(0).SumpElevation, 6)
        ' MH2 is lowered to 0.15 below the pipe's invert there.
        Assert.Equal(96.5 - 0.15, s(1).SumpElevation, 6)
    End Sub

    <Fact>
    Public Sub CheckSumpsFromLispTakesThePipeEntity()
        Dim db = Open(Storm.Replace("SumpElevation = 95.5", "SumpElevation = 96.7"))
        ' The pipe is passed by entity name, as from LISP.
        Lisp("(NET_CheckSumps #110)")
        Assert.Equal(96.5 - 0.15, Parts(Of [Structure])(db)(1).SumpElevation, 6)
    End Sub

    <Fact>
    Public Sub DefaultStructureLayerIsSetToALayerOfTheDrawing()
        Open("LayerTableRecord 100" & vbLf & "  Name = C-STORM" & vbLf)
        ' Structure and pipe layers are separate settings; the pipe layer stays at layer 0.
        Assert.Equal("""0""", Lisp("(ce_GetPipeLayer)"))
        Assert.Equal("""done""", Lisp("(ce_SetStructureLayer ""C-STORM"")"))
        Assert.Equal("""C-STORM""", Lisp("(ce_GetStructureLayer)"))
        Assert.Equal("""0""", Lisp("(ce_GetPipeLayer)"))
    End Sub

    <Fact>
    Public Sub ExcelBridgeWritesAWorkbookFileAndReadsItBack()
        Open("")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim x As New ceExcel
        Assert.True(x.ExcelCreateNew(file))
        ' Row 2, column 3 is cell C2.
        x.ExcelWriteString(2, 3, "MH1")
        x.ExcelSaveAndClose()
        Dim y As New ceExcel
        Assert.True(y.ExcelOpen(file))
        Assert.Equal("MH1", y.ExcelRead("C2"))
        ' An unwritten cell reads as Nothing.
        Assert.Null(y.ExcelRead("C3"))
    End Sub
    <Fact>
    Public Sub PipeUdpFromThePartCatalogueIsAddedToThePipesData()
        Dim db = Open(Storm)
        ' The drawing's part catalogue provides these user-defined properties, one for pipes and
        ' one for structures.
        Dim udp = Initialization.UDPValues.Single(Function(u) u.Desc = "Bedding Type")
        Assert.True(udp.IsPipeUDP)
        Assert.True(Initialization.UDPValues.Single(Function(u) u.Desc = "Cover Type").IsStructureUDP)
        ' Writes Bedding Type into P1's part data.
        ModifyPipeNetworkUDP.ProcessPipeUDP(db.GetObjectId(False, New Handle(&H110), 0), "Bedding Type", "Gravel")
        Dim p = Parts(Of Pipe)(db)(0)
        Assert.Equal("Gravel", CStr(p.PartData.GetDataFieldBy("Bedding Type").Value))
    End Sub
    <Fact>
    Public Sub CatchBasinMakesAStructureAndALeadPipeToTheExistingStructure()
        Dim db = Open(Storm, "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@click cmdOk")
        ' The catch basin point, MH2's location at rim height, and MH2's id; the queued lines
        ' answer the part family dialog.
        Dim ids = CatchBasin.CreateCatchBasinAndStructure(New Point3d(20, 15, 99.5), New Point3d(50, 0, 99), db.GetObjectId(False, New Handle(&H102), 0), "")
        Dim cb = Parts(Of [Structure])(db).Single(Function(x) x.Name.StartsWith("CB"))
        Dim lead = db.AllObjects.OfType(Of Pipe)().Single(Function(x) x.StartStructureId = cb.ObjectId)
        Assert.Equal(New Point3d(20, 15, 99.5), cb.Location)
        Assert.Equal(db.GetObjectId(False, New Handle(&H102), 0), lead.EndStructureId)
        ' The ids come back as the lead pipe, then the catch basin.
        Assert.Equal({lead.ObjectId, cb.ObjectId}, ids)
    End Sub
    ''' <summary>Writes a new workbook in the temp folder with the given cells (row, column, text) and returns its path.</summary>
    Private Shared Function Workbook(ParamArray cells As (Row As Integer, Column As Integer, Text As String)()) As String
        ' A unique name, so each test gets its own workbook.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim x As New ceExcel
        Assert.True(x.ExcelCreateNew(file))
        ' Rows and columns are 1-based numbers, so (2, 3) writes C2.
        For Each c In cells
            x.ExcelWriteString(c.Row, c.Column, c.Text)
        Next
        x.ExcelSaveAndClose()
        Return file
    End Function

    ''' <summary>Opens the Excel dialog through (NET_SeldadorExportPipesToExcel), chooses import or export of the workbook, goes on to the columns page and sets the start row to 16.</summary>
    Private Shared Function ExcelDialog(file As String, import As Boolean) As frmExportToExcel
        Lisp("(NET_SeldadorExportPipesToExcel)")
        Dim frm = Application.OpenForms.OfType(Of frmExportToExcel)().Last()
        ' The two radio buttons choose import or export.
        If import Then
            frm.rbtImportFromExcel.Checked = True
        Else
            frm.rdbExport2Excel.Checked = True
        End If
        frm.txtExcelFile.Text = file
        ' Leaves the first page; the start row is set on the page it reaches.
        frm.cmdTab1Next.PerformClick()
        ' Data starts at row 16, where tests read the first pipe.
        frm.txtStartRow.Text = "16"
        Return frm
    End Function

    ''' <summary>Goes on to the pipes page, exports every pipe, saves the workbook, closes the dialog and opens the workbook to read.</summary>
    Private Shared Function Exported(frm As frmExportToExcel, file As String) As ceExcel
        ' The pipes page lists the network's pipes, and Select All checks them all for export.
        frm.cmdTab2Next.PerformClick()
        frm.Controls.Find("chkSelectAll", True).OfType(Of CheckBox)().Last().Checked = True
        frm.cmdExport.PerformClick()
        ' The dialog's workbook is a non-public field. It is saved through late binding so the
        ' file on disk holds what the export wrote.
        Dim book As Object = GetType(frmExportToExcel).GetField("ExcelWorkBook", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm)
        book.Save()
        ' Closed before the file is opened again, so the file is read as saved.
        frm.Close()
        Dim y As New ceExcel
        Assert.True(y.ExcelOpen(file))
        Return y
    End Function

    <Fact>
    Public Sub ExportToExcelFormWritesTheChosenPipesIntoTheWorksheet()
        Open(Storm)
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        ' Column letters for the data rows: row 0 (the network) goes to A, row 2 (the pipe name)
        ' to B, row 5 to Z.
        frm.dgPipeData.Rows(0).Cells(1).Value = "a"
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(5).Cells(1).Value = "z"
        Dim y = Exported(frm, file)
        ' One pipe per worksheet row from 16 down, in network order.
        Assert.Equal({"Storm", "P1", "Storm", "P2"}, {y.ExcelRead("A16"), y.ExcelRead("B16"), y.ExcelRead("A17"), y.ExcelRead("B17")})
        Assert.Equal("1", CStr(y.ExcelRead("Z16")))
    End Sub
    <Fact>
    Public Sub ExportToExcelWritesNoHglWhenTheStoredSettingsNameNoHglColumns()
        ' the settings key is there (other tools write to it) without HGL columns; P1's HGL down is 97
        Open(Storm.Replace("  EndStructureId = #102" & vbLf, "  EndStructureId = #102" & vbLf & "  HydraulicGradeLineDown = 97.0" & vbLf))
        ' A key under HKEY_CURRENT_USER. Its HGL values are removed for the test, then restored or
        ' removed again afterwards.
        Dim name = "Software\Civil Essentials"
        Dim stored As Object()
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
            stored = {key.GetValue("HGLUp"), key.GetValue("HGLDown")}
            key.DeleteValue("HGLUp", False)
            key.DeleteValue("HGLDown", False)
        End Using
        Try
            Dim file As String = Workbook()
            Dim frm = ExcelDialog(file, False)
            frm.dgPipeData.Rows(2).Cells(1).Value = "b"
            Dim y = Exported(frm, file)
            Assert.Equal("P1", y.ExcelRead("B16"))
            Assert.Null(y.ExcelRead("G16")) ' the coefficient's column, empty without areas
        Finally
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
                ' Restores the previous state; a value that was absent stays absent.
                If stored(0) Is Nothing Then key.DeleteValue("HGLUp", False) Else key.SetValue("HGLUp", stored(0))
                If stored(1) Is Nothing Then key.DeleteValue("HGLDown", False) Else key.SetValue("HGLDown", stored(1))
            End Using
        End Try
    End Sub
    <Fact>
    Public Sub ExportToExcelWeighsEachAreaWithItsOwnCoefficient()
        ' P1 drains two areas: 201 (100, its info block gives CO-EF 0.9) and 202 (300, no info block, coefficient 0.7)
        Open(Storm.Replace("  EndStructureId = #102" & vbLf, "  EndStructureId = #102" & vbLf & "  XDataByApp = LDS_PIPE=1001:LDS_PIPE\;1000:201\;1040:0.5\;1000:202\;1040:0.7" & vbLf) &
"Polyline 201
  Vertices = 0,0; 10,0; 10,10; 0,10
  Bulges = 0; 0; 0; 0
  Closed = True
  XDataByApp = LDS=1001:LDS\;1000:301
Polyline 202
  Vertices = 20,0; 50,0; 50,10; 20,10
  Bulges = 0; 0; 0; 0
  Closed = True
BlockTableRecord 300
  Name = AREAINFO
BlockReference 301
  BlockTableRecord = #300
  Position = 5,5,0
AttributeReference
  Tag = CO-EF
  TextString = 0.9
")
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        ' Row 13 goes to C, where the weighted coefficient is read.
        frm.dgPipeData.Rows(13).Cells(1).Value = "c"
        Dim y = Exported(frm, file)
        Assert.Equal("P1", y.ExcelRead("B16"))
        ' Area 201 is 10 × 10 = 100, with 0.9 from its AREAINFO block; area 202 is 30 × 10 = 300,
        ' with the pipe's 0.7. (100 × 0.9 + 300 × 0.7) / 400 = 0.75.
        Assert.Equal(0.75, CDbl(y.ExcelRead("C16")), 6)
    End Sub

    <Fact>
    Public Sub ExportToExcelWritesTheInvertBelowThePipeCentreWithoutADiameterColumn()
        Open(Storm)
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        ' Clearing row 6 leaves no diameter column.
        frm.dgPipeData.Rows(6).Cells(1).Value = ""
        ' The start invert goes to S.
        frm.dgPipeStartInvert.Rows(0).Cells(1).Value = "s"
        Dim y = Exported(frm, file)
        Assert.Equal("P1", y.ExcelRead("B16"))
        ' P1's centre 97.15, less half of 0.3, gives 97.0.
        Assert.Equal(97.0, CDbl(y.ExcelRead("S16")), 6)
    End Sub
    <Fact>
    Public Sub ExportToExcelWritesTheDeflectionAngleOfAPipeRisingFromAStructureToAnOpenEnd()
        ' P3 leaves MH2 uphill to an open end; P2 leaves MH2 downhill at a right angle to it
        Open(Storm & "Pipe 112
  Name = P3
  NetworkId = #100
  StartPoint = 50,0,96.7
  EndPoint = 50,30,97.0
  StartStructureId = #102
  SizeName = 300 mm Concrete Pipe
")
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        ' Row 19 goes to Y, which is read as the deflection angle.
        frm.dgPipeData.Rows(19).Cells(1).Value = "y"
        Dim y = Exported(frm, file)
        ' P3's row is searched among the three written rows.
        Dim row As Integer = Enumerable.Range(16, 3).Single(Function(r) CStr(y.ExcelRead("B" & r)) = "P3")
        ' P2 runs east and P3 runs north from MH2, so the angle is 90 degrees, written with four
        ' decimals.
        Assert.Equal("90.0000", CStr(y.ExcelRead("Y" & row)))
    End Sub
    <Fact>
    Public Sub ExportToExcelWritesTheRunIntoAStructureWhoseOtherPipeFallsToAnOpenEnd()
        ' P3 leaves MH3, the low end of P2, downhill to an open end
        Open(Storm & "Pipe 112
  Name = P3
  NetworkId = #100
  StartPoint = 100,0,95.95
  EndPoint = 150,0,95.5
  StartStructureId = #103
  SizeName = 300 mm Concrete Pipe
")
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        Dim y = Exported(frm, file)
        ' P3 follows P2 out of MH3, so all three pipes come in run order.
        Assert.Equal({"P1", "P2", "P3"}, {y.ExcelRead("B16"), y.ExcelRead("B17"), y.ExcelRead("B18")})
    End Sub
    ''' <summary>Answers the next file dialog (Mono's own open or save window) with the path, from a timer of the thread that opens it.</summary>
    Private Shared Sub FileDialogAnswer(path As String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' The file dialog is found by its type name; a timer tick on the
                               ' same thread reaches it while it is modal.
                               Dim f = Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
                               If f Is Nothing Then Return
                               ' Disposed at once, so one timer answers only one dialog.
                               t.Dispose()
                               ' The editable combo box holds the file name.
                               f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                               ' AcceptButton performs Open or Save.
                               f.AcceptButton.PerformClick()
                           End Sub
        t.Start()
    End Sub
    <Fact>
    Public Sub ExportToExcelSettingsFileKeepsTheStartManholeUdpTotalColumns()
        Open(Storm)
        Dim frm = ExcelDialog(Workbook(), False)
        Dim xml As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".xml")
        For i = 0 To 3 ' the UDP total rows, after name, diameter, rim, sump and UDP1-4
            frm.dgStartManhole.Rows(8 + i).Cells(1).Value = "W" & i
        Next
        ' Each file dialog needs its own answer timer, started before the button opens the dialog.
        FileDialogAnswer(xml)
        frm.cmdSaveSettings.PerformClick()
        FileDialogAnswer(xml)
        frm.cmdLoadSettings.PerformClick()
        ' Read after Load, which rewrites these rows from the file.
        Dim loaded = Enumerable.Range(8, 4).Select(Function(r) CStr(frm.dgStartManhole.Rows(r).Cells(1).Value)).ToArray()
        frm.Close()
        Assert.Equal({"W0", "W1", "W2", "W3"}, loaded)
    End Sub
    <Fact>
    Public Sub ExportToExcelLoadsASavedPipeSelection()
        ' The input answers the save-selection name, then picks Run1 in the load list.
        Open(Storm & "RegAppTableRecord 120" & vbLf & "  Name = runname" & vbLf,
             "@set txtSavedSelectionName Run1", "@click cmdOk", "@select lstSavedSelections Run1", "@click OK")
        Dim frm = ExcelDialog(Workbook(), False)
        frm.cmdTab2Next.PerformClick()
        ' Only P1 is selected, then saved as Run1 through the queued lines.
        frm.Controls.Find("lstPipes", True).OfType(Of ListBox)().Last().SetSelected(0, True) ' P1 alone
        frm.cmdSaveSelection.PerformClick()
        ' All pipes go into the list first; loading Run1 then replaces them.
        frm.Controls.Find("chkSelectAll", True).OfType(Of CheckBox)().Last().Checked = True
        frm.cmdLoad.PerformClick()
        Dim rows = frm.lstPipe.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).ToArray()
        frm.Close()
        ' The loaded run shows P1 as its heading and as its only pipe.
        Assert.Equal({"P1", "P1"}, rows)
    End Sub
    <Fact>
    Public Sub ExportToExcelLoadWithoutAHighlightedSavedSelectionDeletesAndLoadsNothing()
        Open(Storm & "RegAppTableRecord 120" & vbLf & "  Name = runname" & vbLf, "@set txtSavedSelectionName Run1", "@click cmdOk")
        Dim frm = ExcelDialog(Workbook(), False)
        frm.cmdTab2Next.PerformClick()
        frm.Controls.Find("lstPipes", True).OfType(Of ListBox)().Last().SetSelected(0, True) ' P1 alone
        frm.cmdSaveSelection.PerformClick()
        frm.Controls.Find("chkSelectAll", True).OfType(Of CheckBox)().Last().Checked = True
        ' Delete with nothing highlighted keeps the list open, and it is cancelled
        Dim buttons As New Queue(Of String)({"cmdDelete", "cmdCancel"})
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.OfType(Of frmPipeEdit4LoadSelection)().LastOrDefault(Function(x) x.Visible)
                               If f Is Nothing OrElse buttons.Count = 0 Then Return
                               CType(f.Controls(buttons.Dequeue()), Button).PerformClick()
                           End Sub
        t.Start()
        ' First Load: Delete with nothing highlighted, then Cancel, both from the timer.
        frm.cmdLoad.PerformClick()
        t.Dispose()
        ' OK with nothing highlighted: the dialog says so and stays open; cancelled, nothing is loaded
        CommandLine.SetInput(New StringReader("@click OK" & vbLf & "@click OK" & vbLf & "@click cmdCancel"))
        frm.cmdLoad.PerformClick()
        Dim saved = frm.Controls.Find("lstSavedSelection", True).OfType(Of ListBox)().Last().Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
        Dim rows = frm.lstPipe.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).ToArray()
        frm.Close()
        Assert.Contains("Run1", saved)
        ' The list still shows all the pipes as the run P1 to P2 with its two pipes.
        Assert.Equal({"P1 to P2", "P1", "P2"}, rows)
    End Sub
    <Fact>
    Public Sub ExportToExcelNestsTheOtherSideBranchUnderACheckedBranchPipe()
        ' P3 and P4 drain into MH2 beside P1, whose run goes on through P2: three runs, P1 to P2, P3 and P4
        Open(Storm & "Structure 104
  Name = MH4
  NetworkId = #100
  Location = 50,40,99.5
  RimElevation = 99.5
  SumpElevation = 96
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Structure 105
  Name = MH5
  NetworkId = #100
  Location = 50,-40,99.5
  RimElevation = 99.5
  SumpElevation = 96
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 112
  Name = P3
  NetworkId = #100
  StartPoint = 50,40,97.0
  EndPoint = 50,0,96.7
  StartStructureId = #104
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
Pipe 113
  Name = P4
  NetworkId = #100
  StartPoint = 50,-40,96.9
  EndPoint = 50,0,96.7
  StartStructureId = #105
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
")
        Dim frm = ExcelDialog(Workbook(), False)
        frm.cmdTab2Next.PerformClick()
        frm.Controls.Find("chkSelectAll", True).OfType(Of CheckBox)().Last().Checked = True
        ' P3's row, which is indented by five spaces, gets checked.
        frm.lstPipe.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "     P3").Checked = True
        ' Empty spacer rows are dropped.
        Dim rows = frm.lstPipe.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).Where(Function(s) s <> "").ToArray()
        frm.Close()
        ' P4's run goes under P3; the run through the junction stays as it is
        Assert.Equal({"P1 to P2", "P1", "P2", "P3", "P3", "P4"}, rows)
    End Sub
    <Fact>
    Public Sub ExportToExcelLeavesTheRunsAsTheyAreWhenACheckedPipesBranchIsNotSelected()
        ' P3 drains into MH2 beside P1, but only P1 and P2 are selected
        Open(Storm & "Structure 104
  Name = MH4
  NetworkId = #100
  Location = 50,40,99.5
  RimElevation = 99.5
  SumpElevation = 96
  SizeName = 1200 mm dia Concentric Cylindrical Structure
Pipe 112
  Name = P3
  NetworkId = #100
  StartPoint = 50,40,97.0
  EndPoint = 50,0,96.7
  StartStructureId = #104
  EndStructureId = #102
  SizeName = 300 mm Concrete Pipe
")
        Dim frm = ExcelDialog(Workbook(), False)
        frm.cmdTab2Next.PerformClick()
        Dim pipes = frm.Controls.Find("lstPipes", True).OfType(Of ListBox)().Last()
        pipes.SetSelected(pipes.FindStringExact("P1"), True)
        pipes.SetSelected(pipes.FindStringExact("P2"), True)
        ' P1's row is checked; its branch P3 is not in the selection.
        frm.lstPipe.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "     P1").Checked = True
        Dim rows = frm.lstPipe.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).Where(Function(s) s <> "").ToArray()
        frm.Close()
        Assert.Equal({"P1 to P2", "P1", "P2"}, rows)
    End Sub
    <Fact>
    Public Sub ExportToExcelAddsTheUpstreamPipesUdpToAPipesUdpTotal()
        Open(Storm)
        Dim file As String = Workbook()
        Dim frm = ExcelDialog(file, False)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(24).Cells(0).Value = "Wall Thickness" ' UDP1, summed over the pipes upstream
        frm.dgPipeData.Rows(28).Cells(0).Value = "Wall Thickness" ' UDP total 1, the pipe's own added
        frm.dgPipeData.Rows(28).Cells(1).Value = "ab"
        Dim y = Exported(frm, file)
        Assert.Equal({"P1", "P2"}, {y.ExcelRead("B16"), y.ExcelRead("B17")})
        ' Each total adds the pipe's own value to the values upstream, so with equal sizes P2's
        ' total is twice P1's.
        Assert.Equal(2 * CDbl(y.ExcelRead("AB16")), CDbl(y.ExcelRead("AB17")), 6)
    End Sub
    <Fact>
    Public Sub ImportFromExcelSetsThePipeCentreHalfItsHeightAboveTheInvertWithoutASizeColumn()
        Dim db = Open(Storm)
        ' Row 16: name P1 in B (column 2), invert 96.9 in S (column 19).
        Dim file As String = Workbook((16, 2, "P1"), (16, 19, "96.9"))
        Dim frm = ExcelDialog(file, True)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(6).Cells(1).Value = ""
        frm.dgPipeStartInvert.Rows(0).Cells(1).Value = "s"
        frm.cmdTab2Next.PerformClick()
        frm.Close()
        ' 96.9 plus half of 0.3 = 97.05.
        Assert.Equal(97.05, Parts(Of Pipe)(db)(0).StartPoint.Z, 6)
    End Sub
    <Fact>
    Public Sub ImportFromExcelRegradesARunFromItsNewStartDownToItsKeptEnd()
        ' P1 and P2 joined at a null structure MH2, which the import walks through as one run
        Dim db = Open(Storm.Replace("  RimElevation = 99" & vbLf, "  RimElevation = 99" & vbLf & "  PartTypeName = NullStructure" & vbLf).Replace("  EndStructureId = #102", "  EndStructureId = #102" & vbLf & "  HydraulicGradeLineDown = 97.0"))
        ' Run name P1~~P2 in B, HGL 97.5 in G, start invert 96.9 in S.
        Dim file As String = Workbook((16, 2, "P1~~P2"), (16, 7, "97.5"), (16, 19, "96.9"))
        Dim frm = ExcelDialog(file, True)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(6).Cells(1).Value = ""
        ' Row 14 goes to G, the HGL; row 15 is cleared.
        frm.dgPipeData.Rows(14).Cells(1).Value = "g"
        frm.dgPipeData.Rows(15).Cells(1).Value = ""
        frm.dgPipeStartInvert.Rows(0).Cells(1).Value = "s"
        frm.cmdTab2Next.PerformClick()
        frm.Close()
        Dim p = Parts(Of Pipe)(db)
        ' the centre line starts at 97.05 and falls along the run to a kept lower end, pipe after pipe; it does not climb
        Assert.Equal(97.05, p(0).StartPoint.Z, 6)
        Assert.Equal(p(0).EndPoint.Z, p(1).StartPoint.Z, 6)
        Assert.True(p(0).StartPoint.Z > p(0).EndPoint.Z AndAlso p(1).StartPoint.Z > p(1).EndPoint.Z, String.Join(" ", p.Select(Function(q) q.StartPoint.Z & ">" & q.EndPoint.Z)))
        ' so does the hydraulic grade line from the new 97.5
        Assert.Equal(97.5, p(0).HydraulicGradeLineUp, 6)
        Assert.Equal(p(0).HydraulicGradeLineDown, p(1).HydraulicGradeLineUp, 6)
        Assert.True(p(0).HydraulicGradeLineUp > p(0).HydraulicGradeLineDown AndAlso p(1).HydraulicGradeLineUp > p(1).HydraulicGradeLineDown, String.Join(" ", p.Select(Function(q) q.HydraulicGradeLineUp & ">" & q.HydraulicGradeLineDown)))
    End Sub
    <Fact>
    Public Sub CreatePipeTakesTheLargestSizeOfTheFamilyNotAboveTheAskedDiameter()
        Dim db = Open(Storm)
        Using tr = db.TransactionManager.StartTransaction()
            Dim fam = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetPartsLists()(0).PipeList.First(Function(f) f.Name = "Concrete Pipe")
            ' 500 is asked; 450 is the largest size of the family not above it.
            Dim id = CatchBasin.CreatePipe("Storm", fam.ObjId, New Point3d(0, 20, 98), New Point3d(50, 20, 97.5), 500, ObjectId.Null, ObjectId.Null)
            Assert.Equal("450 mm Concrete Pipe", DirectCast(id.GetObject(OpenMode.ForRead), Pipe).PartSizeName)
        End Using
    End Sub
    <Fact>
    Public Sub CreatePipeAndStructureFromLispTakeWholeNumbers()
        Dim db = Open(Storm)
        Dim lists = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetPartsLists()(0)
        ' Part family handles are passed to LISP as entity names, written #handle.
        Dim pipeFamily = lists.PipeList.First(Function(f) f.Name = "Concrete Pipe").ObjId.Handle.ToString()
        Dim structureFamily = lists.StructureList.First(Function(f) f.Name = "Concentric Cylindrical Structure").ObjId.Handle.ToString()
        ' 500 is given as an integer, not a real.
        Assert.NotEqual("nil", Lisp("(NET_SeldadorCreatePipe ""Storm"" #" & pipeFamily & " 500 (0.0 20.0 98.0) (50.0 20.0 97.5) nil nil)"))
        ' The structure's numbers are also whole; its sump lands at 95.
        Assert.NotEqual("nil", Lisp("(NET_SeldadorCreateStructure ""Storm"" #" & structureFamily & " 0 (20.0 20.0 99.0) 0 1500 99 95 nil nil nil)"))
        Assert.Equal("450 mm Concrete Pipe", Parts(Of Pipe)(db).Single(Function(q) q.StartPoint.Y = 20).PartSizeName)
        Assert.Equal(95.0, Parts(Of [Structure])(db).Single(Function(s) s.Location.X = 20).SumpElevation, 6)
    End Sub
    <Fact>
    Public Sub CatchBasinGivesTheNetworkBackItsOwnStructureNameTemplate()
        ' The network carries its own structure name template.
        Dim db = Open(Storm.Replace("  Name = Storm" & vbLf, "  Name = Storm" & vbLf & "  StructureNameTemplate = MH(<[Next Counter(CP)]>)" & vbLf),
                      "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@click cmdOk")
        CatchBasin.CreateCatchBasinAndStructure(New Point3d(20, 15, 99.5), New Point3d(50, 0, 99), db.GetObjectId(False, New Handle(&H102), 0), "")
        ' After the catch basin is made, the network's template is as it was.
        Assert.Equal("MH(<[Next Counter(CP)]>)", db.AllObjects.OfType(Of Network)().Single().StructureNameTemplate)
    End Sub

    <Fact>
    Public Sub CatchBasinShowsItsSettingsOnceWhenTheFirstAreCancelled()
        ' The first settings dialog is cancelled; it is shown once more and filled in, and the
        ' last line closes the next dialog.
        Open(Storm & "TinSurface 120
  Name = EG
  Vertices = -10,-10,101; 110,-10,101; 110,10,101; -10,10,101
", "@close cancel", "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@select cboSurface EG", "@click cmdOk", "@close cancel")
        Assert.Equal("""Success""", Lisp("(NET_SeldadorCatchBasinPipeAndStructureCmd """")"))
    End Sub

    <Fact>
    Public Sub CatchBasinBringsABoxCulvertUpToTheLowestObvertAtTheStructure()
        ' a 900 x 600 box culvert from a catch basin at 10,15 to MH2, where P2's obvert 96.7 is the lowest
        Dim db = Open(Storm & "TinSurface 120
  Name = EG
  Vertices = -10,-30,101; 130,-30,99.5; 130,30,99.5; -10,30,101
", "@select ComboBoxPipePartFamily 2", "@select ComboBoxStructurePartFamily 0", "@select cboSurface EG", "@click cmdOk", "10,15", "102", "")
        Lisp("(NET_SeldadorCatchBasinPipeAndStructureCmd """")")
        ' The lead is the pipe into MH2 other than P1.
        Dim lead = Parts(Of Pipe)(db).Single(Function(p) p.EndStructureId = db.GetObjectId(False, New Handle(&H102), 0) AndAlso p.Name <> "P1")
        ' End centre plus half the height is the obvert. P2's obvert at MH2 is 96.55 + 0.15 =
        ' 96.7, below P1's 96.65 + 0.15 = 96.8.
        Assert.Equal(96.7, lead.EndPoint.Z + lead.InnerHeight / 2, 6)
    End Sub

    <Fact>
    Public Sub CatchBasinRunsAgainInTheSavedDrawingWhoseSettingsHoldABoxCulvert()
        ' the box culvert chosen above is stored in the drawing's settings, read back when it is opened again
        CatchBasinBringsABoxCulvertUpToTheLowestObvertAtTheStructure()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".dwg")
        ' Saved to a new file and opened again, so the settings are read from disk.
        AcApp.DocumentManager.MdiActiveDocument.Database.SaveAs(path, DwgVersion.Current)
        ' Only the settings dialog's OK and an empty line are queued.
        CommandLine.SetInput(New StringReader(String.Join(vbLf, "@click cmdOk", "")))
        AcApp.DocumentManager.Open(path)
        Assert.Equal("""Success""", Lisp("(NET_SeldadorCatchBasinPipeAndStructureCmd """")"))
    End Sub

    <Fact>
    Public Sub CatchBasinOpensOnAPartsListWithoutStructures()
        ' Parts list 0 holds only a pipe family, so the structure parts list is switched to 1,
        ' Full.
        Open("PartsList 140
  Name = Pipes Only
PartFamily 141
  Name = Concrete Pipe
  Domain = Pipe
  Shape = Circular
  Guid = B1B2C3D4-0001-4000-8000-000000000001
PartSize 142
  Name = 300 mm Concrete Pipe
PartsList 150
  Name = Full
PartFamily 153
  Name = Concentric Cylindrical Structure
  Domain = Structure
  Shape = Cylindrical
  Guid = B1B2C3D4-0004-4000-8000-000000000004
PartSize 154
  Name = 1200 mm dia Concentric Cylindrical Structure
TinSurface 120
  Name = EG
  Vertices = -10,-10,101; 110,-10,101; 110,10,101; -10,10,101
" & Storm, "@select ComboBoxStructurePartsList 1", "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@select cboSurface EG", "@click cmdOk", "@close cancel")
        Assert.Equal("""Success""", Lisp("(NET_SeldadorCatchBasinPipeAndStructureCmd """")"))
    End Sub

    <Fact>
    Public Sub PipeEditorListsEachPipeOnceWhenTheSelectionHoldsAStructure()
        Dim db = Open(Storm)
        Dim names As New List(Of String)
        ' Structure 102 among the pipes adds no row.
        Editor(db, Sub(frm) names.AddRange(frm.DataGridViewPipes.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value))), &H110, &H102, &H111)
        Assert.Equal({"P1", "P2"}, names)
    End Sub

    <Fact>
    Public Sub PipeEditorSetsABoxPipeCentreHalfItsHeightAboveTheEditedInvert()
        ' P1 becomes a 900 x 600 box with centres 97.3 and 96.8, so its invert is 97.3 − 0.3 =
        ' 97.0.
        Dim db = Open(Storm.Replace("StartPoint = 0,0,97.15" & vbLf & "  EndPoint = 50,0,96.65", "StartPoint = 0,0,97.3" & vbLf & "  EndPoint = 50,0,96.8").Replace("SizeName = 300 mm Concrete Pipe" & vbLf & "Pipe 111", "SizeName = 900 x 600 mm Concrete Box Culvert" & vbLf & "Pipe 111"))
        Editor(db, Sub(frm)
                       Assert.Equal(97.0, Row(frm, 0).pipeEditStartInvert, 6)
                       frm.DataGridViewPipes.Rows(0).Cells(2).Value = 97.2
                       frm.cmdOk.PerformClick()
                   End Sub, &H110)
        Dim p = Parts(Of Pipe)(db)(0)
        Assert.Equal(0.6, p.InnerHeight, 6)
        Assert.Equal(97.5, p.StartPoint.Z, 6) ' 97.2 + 0.6 / 2, not 97.2 + 0.9 / 2
    End Sub

    <Fact>
    Public Sub PipeSelectionByProfileViewIsEmptyInADrawingWithoutProfileViews()
        Open(Storm)
        Using f As New Form
            Dim c As New ceSelectPipe
            f.Controls.Add(c)
            f.Show()
            ' Choosing this method fills the profile view list from the drawing, which has none.
            c.cboSelectionMethod.Text = "By Profile View"
            Assert.Equal(0, c.cmbPV_ProfileV.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SaveSelectionDialogAsksAgainForABlankName()
        ' OK with a blank name brings up a message, closed with ok; then Run1 is entered.
        Open(Storm, "@click cmdOk", "@close ok", "@set txtSavedSelectionName Run1", "@click cmdOk")
        Using frm As New frmPipeEdit4SaveSelection
            Assert.Equal(DialogResult.OK, AcApp.ShowModalDialog(frm))
            Assert.Equal("Run1", frm.txtSavedSelectionName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ImportFromExcelLeavesAStructureWhoseDiameterCellIsBlank()
        Dim db = Open(Storm)
        Dim file As String = Workbook((16, 2, "P1"))
        Dim frm = ExcelDialog(file, True)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(6).Cells(1).Value = ""
        ' AD is empty in row 16.
        frm.dgStartManhole.Rows(1).Cells(1).Value = "ad" ' the start manhole's diameter column, empty in row 16
        frm.cmdTab2Next.PerformClick()
        frm.Close()
        ' The size is unchanged.
        Assert.Equal("1200 mm dia Concentric Cylindrical Structure", Parts(Of [Structure])(db)(0).PartSizeName)
    End Sub

    <Fact>
    Public Sub ImportFromExcelAppliesARowWhosePipeAndStructureSizeCellsHoldText()
        Dim db = Open(Storm)
        ' Row 16 also holds n/a in C (column 3), the pipe diameter, and in AD (column 30), the
        ' structure diameter.
        Dim file As String = Workbook((16, 2, "P1"), (16, 3, "n/a"), (16, 19, "96.9"), (16, 30, "n/a"))
        Dim frm = ExcelDialog(file, True)
        frm.dgPipeData.Rows(2).Cells(1).Value = "b"
        frm.dgPipeData.Rows(6).Cells(1).Value = "c" ' the diameter column
        frm.dgPipeStartInvert.Rows(0).Cells(1).Value = "s"
        frm.dgStartManhole.Rows(1).Cells(1).Value = "ad"
        frm.cmdTab2Next.PerformClick()
        frm.Close()
        Assert.Equal(97.05, Parts(Of Pipe)(db)(0).StartPoint.Z, 6)
        Assert.Equal("300 mm Concrete Pipe", Parts(Of Pipe)(db)(0).PartSizeName)
        Assert.Equal("1200 mm dia Concentric Cylindrical Structure", Parts(Of [Structure])(db)(0).PartSizeName)
    End Sub

    <Fact>
    Public Sub PipeEditorGivesANewPartFamilyAndItsShapeToTheOtherSelectedRows()
        Dim db = Open(Storm)
        Dim family As Object = Nothing, shape As Object = Nothing
        Editor(db, Sub(frm)
                       Dim c = frm.pipeEditPipePartFamilyDropDown.Index
                       ' Row 1's cell is selected first, then row 0's, so both are selected when
                       ' row 0 is edited.
                       frm.DataGridViewPipes.Rows(1).Cells(c).Selected = True
                       frm.DataGridViewPipes.Rows(0).Cells(c).Selected = True
                       frm.DataGridViewPipes.Rows(0).Cells(c).Value = "Concrete Box Culvert"
                       family = frm.DataGridViewPipes.Rows(1).Cells(c).Value
                       shape = Row(frm, 1).pipeEditPipeShapeType
                   End Sub, &H110, &H111)
        Assert.Equal("Concrete Box Culvert", family)
        ' The shape type is held as text.
        Assert.Equal("3", shape)
    End Sub
End Class
