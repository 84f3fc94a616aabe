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

    Private host As HostStart.Host

    ''' <summary>Starts the host on the drawing (with extra objects appended).</summary>
    Friend Shared Function Start(Optional extra As String = "") As HostStart.Host
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "alignments-" & Guid.NewGuid().ToString("N") & ".dwg")
        IO.File.WriteAllText(path, Drawing & extra)
        Dim h As New HostStart.Host
        Assert.True(h.Start(path, GetType(frmJoinAlignments).Assembly.Location))
        Return h
    End Function

    Friend Shared Function Db() As Database
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    Friend Shared Function Named(Of T As DBObject)(name As String) As T
        Return Db.AllObjects.OfType(Of T).Single(Function(o) Not o.IsErased AndAlso CallByName(o, "Name", CallType.Get) = name)
    End Function

    <Fact>
    Public Sub JoinAlignmentsMakesOneAlignmentWithBothProfiles()
        host = Start()
        Dim f As New frmJoinAlignments
        f.Show()
        Assert.Equal({"Main", "Branch"}, f.lstFirst.Items.Cast(Of String).ToArray())
        f.lstFirst.SelectedIndex = 0
        f.lstSecond.SelectedIndex = 1
        f.rbnew.Checked = True
        f.txtNewAlignName.Text = "Joined"
        f.cmdOk.PerformClick()
        Assert.Equal("OK", f.ReturnMethod)

        Dim joined = Named(Of Alignment)("Joined")
        ' Main's line and arc, the 10 m tangent across the gap, Branch's line
        Assert.Equal(100 + Math.PI * 25 + 10 + 100, joined.EndingStation, 6)
        Dim sta, off As Double
        joined.StationOffset(153, 110, sta, off)
        Assert.Equal(100 + Math.PI * 25 + 10 + 50, sta, 6)
        Assert.Equal(3, off, 6)
        ' the new finished ground profile: Main's PVIs, then Branch's moved to where Branch now starts
        Dim fg = Db.AllObjects.OfType(Of Profile).Single(Function(p) p.AlignmentId = joined.ObjectId)
        Assert.Equal(5, fg.PVIs.Count)
        Assert.Equal(102, fg.ElevationAt(100 + Math.PI * 25 + 10 + 50), 6)
        f.Dispose()
        host.Stop()
    End Sub

    <Fact>
    Public Sub OffsetAlignmentMakesGradedFeatureLinesEachSide()
        host = Start()
        StandIn.CommandLine.SetInput(New IO.StringReader("110" & vbLf))
        Dim f As New FrmMultipliAlignmentOffset2FeatureLines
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
        Assert.Equal(145, left.EndPoint.X, 6)
        Assert.Equal(50, left.EndPoint.Y, 6)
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
        g.Rows(2).Cells("PVI_ELEVATION").Value = 102D
        f.btn_UptadeProfile.PerformClick()
        Dim fg = Named(Of Profile)("Main FG")
        Assert.Equal(102, fg.ElevationAt(178), 6)
        Assert.Equal(103, fg.ElevationAt(129), 6)
        f.Dispose()
        host.Stop()
    End Sub

End Class
