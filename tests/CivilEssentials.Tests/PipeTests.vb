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
    Private Shared host As HostStart.Host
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
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "pipes_" & Guid.NewGuid().ToString("N") & ".dwg")
        File.WriteAllText(path, drawing)
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        AcApp.DocumentManager.Open(path)
        If host Is Nothing Then
            host = New HostStart.Host()
            host.Load(GetType(CreateNetworks).Assembly)
        End If
        Dim db = AcApp.DocumentManager.MdiActiveDocument.Database
        Return db
    End Function

    Public Sub Run(lines As String())
        Open(Storm)
        Dim h As New HostStart.Host()
        h.Load(GetType(CreateNetworks).Assembly)
        For Each l In lines
            Try
                h.Execute(l)
            Catch ex As Exception
                output.WriteLine("EX " & ex.ToString())
            End Try
            File.WriteAllText("/tmp/probe.txt", output.ToString())
        Next
        File.WriteAllText("/tmp/probe.txt", output.ToString())
    End Sub

    Private Shared Function Parts(Of T As Part)(db As Database) As List(Of T)
        Return db.AllObjects.OfType(Of T)().Where(Function(p) Not p.IsErased).OrderBy(Function(p) p.Name).ToList()
    End Function

    <Fact>
    Public Sub CreateNetworkBuildsStructuresAndPipesFromTheListsWithTheChosenParts()
        Dim db = Open("", "@select ComboBoxPipePartFamily 0", "@select ComboBoxStructurePartFamily 0", "@click cmdOk")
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
        Assert.Equal(50.0, p.Length2D, 6)
        Dim b = Parts(Of [Structure])(db)(1)
        Assert.Equal("B", b.Name)
        Assert.Equal(p.EndStructureId, b.ObjectId)
        Assert.Equal(96.0, b.SumpElevation)
        Assert.Equal(1.0, b.SumpDepth, 6)
    End Sub

    ''' <summary>Opens the pipe editor on pipes P1 and P2 as NET_PipeEditor does (modal), runs an action in it once it is up, then hides it.</summary>
    Private Shared Sub Editor(db As Database, action As Action(Of frmPipeEdit6))
        Using frm As New frmPipeEdit6("")
            frm.SelectResultBuffer = New ResultBuffer(New TypedValue(5006, db.GetObjectId(False, New Handle(&H110), 0)), New TypedValue(5006, db.GetObjectId(False, New Handle(&H111), 0)))
            Dim loaded As Boolean
            AddHandler frm.Load, Sub() loaded = True
            Using t As New Timer With {.Interval = 50}
                AddHandler t.Tick, Sub()
                                       If Not loaded Then Return
                                       t.Stop()
                                       action(frm)
                                       frm.Hide()
                                   End Sub
                t.Start()
                AcApp.ShowModalDialog(frm)
            End Using
        End Using
    End Sub

    Private Shared Function Row(frm As frmPipeEdit6, i As Integer) As PipeEdit.PipeEditTableRow
        Return CType(CType(frm.DataGridViewPipes.Rows(i).DataBoundItem, DataRowView).Row, PipeEdit.PipeEditTableRow)
    End Function

    <Fact>
    Public Sub PipeEditorShowsTheSelectedPipesAndSavesAGridEditToTheDrawing()
        Dim db = Open(Storm)
        Dim names As New List(Of String)
        Editor(db, Sub(frm)
                       names.AddRange(frm.DataGridViewPipes.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
                       Assert.Equal(97.0, Row(frm, 0).pipeEditStartInvert, 6)
                       frm.DataGridViewPipes.Rows(0).Cells(2).Value = 97.2
                       frm.cmdOk.PerformClick()
                   End Sub)
        Assert.Equal({"P1", "P2"}, names)
        Dim p = Parts(Of Pipe)(db)
        Assert.Equal(97.2, p(0).StartInvert, 6)
        Assert.Equal(-0.01, p(0).Slope, 6)
    End Sub
End Class
Public Class PipeProbe
    <Fact>
    Public Sub Probe()
        Dim t0 As New PipeTests()
        t0.Run(IO.File.ReadAllLines("/tmp/probe.scr"))
    End Sub
End Class
