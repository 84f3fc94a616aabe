Imports System.IO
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
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "points_" & Guid.NewGuid().ToString("N") & ".dwg")
        File.WriteAllText(path, drawing)
        CommandLine.Output = output
        CommandLine.SetInput(New StringReader(String.Join(vbLf, input)))
        AcApp.DocumentManager.Open(path)
        If host Is Nothing Then
            host = New HostStart.Host()
            host.Load(GetType(frmACADConvert).Assembly)
        End If
        Return AcApp.DocumentManager.MdiActiveDocument.Database
    End Function

    Private Shared Function Points(db As Database) As List(Of CogoPoint)
        Return db.AllObjects.OfType(Of CogoPoint)().Where(Function(p) Not p.IsErased).OrderBy(Function(p) p.PointNumber).ToList()
    End Function

    <Fact>
    Public Sub AcadConvertTurnsBlocksWithAnElevationAttributeIntoCogoPoints()
        Dim db = Open(Survey, "@select lstAcadObjType 4", "@select lstBlocks MH", "@select lstAtts 0", "@set txtDesc MH", "@set txtName SMH",
                      "@check chkDelete on", "@click cmdConvert", "all", "@close ok", "@close cancel")
        Using frm As New frmACADConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End Using
        Dim made = Points(db).Where(Function(p) p.PointNumber > 5).ToList()
        Assert.Equal({99.25, 98.75}, made.Select(Function(p) p.Elevation))
        Assert.Equal({50.0, 70.0}, made.Select(Function(p) p.Easting))
        Assert.Equal("SMH_10", made(0).PointName)
        Assert.Equal("MANHOLE", made(0).FullDescription.Trim())
        Assert.False(db.AllObjects.OfType(Of BlockReference)().Any(Function(b) Not b.IsErased))
    End Sub
End Class
