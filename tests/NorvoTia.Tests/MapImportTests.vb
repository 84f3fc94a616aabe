' Tests the map-import work that runs without WPF: downloading and saving a tile, converting
' between the tile system's coordinates, and running a relay command. The two download tests set
' the shared ServiceAddress to a local map service built with the status and body it answers with,
' then construct a GoogleMapsImage, whose constructor fetches the tile and writes it to disk. Each
' test gets a fresh temp folder, so its file assertions see only its own output.
Imports System.IO
Imports System.Net
Imports Autodesk.AutoCAD.Geometry
Imports CivilEssentials
Imports Xunit

''' <summary>
''' The map-import window's models cannot load under Mono (their Visibility fields need WPF); what of their work runs
''' without it is tested here, against the map service stand-in.
''' </summary>
Public Class MapImportTests
    ''' <summary>
    ''' The GUID suffix makes each folder unique, so Directory.GetFiles sees only what one test
    ''' wrote.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "norvotia_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub SatelliteTileIsAskedForAndSavedUnderANewName()
        Using service As New StandIn.MapService(200, "tile bytes")
            GoogleMapsImage.ServiceAddress = service.Address
            Dim folder = NewFolder()
            Dim image As New GoogleMapsImage(New Point2d(40.714, -73.998), 17, Path.Combine(folder, "site.jpg"), "site", "KEY1", ".jpg", "jpg")

            ' Exactly one request is made, carrying the centre as latitude,longitude, the zoom, a
            ' fixed 640x640 size, satellite type, the format argument and the key.
            Assert.Equal("/maps/api/staticmap?center=40.714,-73.998&zoom=17&size=640x640&maptype=satellite&format=jpg&key=KEY1", service.Requests.Single())
            Assert.Equal(folder, Path.GetDirectoryName(image.FinalFileLocation))
            ' The saved file takes the given base name plus an underscore and 32 hex digits, so
            ' repeated imports into one folder get distinct files.
            Assert.Matches("^site_[0-9a-f]{32}\.jpg$", Path.GetFileName(image.FinalFileLocation))
            Assert.Equal("tile bytes", File.ReadAllText(image.FinalFileLocation))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedKeyThrowsOutOfTheTileAndSavesNothing()
        Using service As New StandIn.MapService(403, "The provided API key is invalid.")
            GoogleMapsImage.ServiceAddress = service.Address
            Dim folder = NewFolder()
            ' The 403 comes out of the constructor as a WebException before any file is written.
            Dim ex = Assert.Throws(Of WebException)(Function() New GoogleMapsImage(New Point2d(1, 2), 3, Path.Combine(folder, "x.png"), "x", "BAD", ".png", "png"))
            Assert.Contains("(403)", ex.Message)
            Assert.Empty(Directory.GetFiles(folder))
        End Using
    End Sub

    <Fact>
    Public Sub WorldCoordinatesTurnIntoLatitudeAndLongitude()
        ' The world's center is (0, 0); its top left corner the Mercator map's edge, 85.05113 N 180 W.
        Dim center = New Point2d(128, 128).WorldCoordToPixelXY(3).PixelXYToLatLong(3)
        ' The shared-method form is used here and the extension form above; pixel (0, 0) at level
        ' 5 is the map's top-left corner.
        Dim corner = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(New Point2d(0, 0), 5), 5)
        Assert.Equal(0, center.X, 9)
        Assert.Equal(0, center.Y, 9)
        Assert.Equal(85.05113, corner.X, 5)
        Assert.Equal(-180, corner.Y, 9)
    End Sub

    <Fact>
    Public Sub OneArgumentRelayCommandRunsItsAction()
        Dim runs As Integer = 0
        Dim command As New NorvoTia.RelayCommand(Sub() runs += 1)
        ' Built with only an action, the command reports CanExecute as true.
        Assert.True(command.CanExecute(Nothing))
        command.Execute(Nothing)
        Assert.Equal(1, runs)
    End Sub
End Class
