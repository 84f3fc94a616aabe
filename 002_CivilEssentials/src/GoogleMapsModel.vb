' Drives a Civil 3D tool that shows a Google Maps page, then imports satellite images as raster
' images and Elevation API samples as a TIN surface into the working drawing. The page comes from
' an HTML template filled with the current latitude, longitude and API key. The key is kept in the
' current user's registry and edited through the OK and Cancel commands, which also switch the
' visibility properties. CreateGridImages takes tile centers in map world coordinates, while
' CreateSurface takes lat/long degrees and lays out north-south sample paths 30 m apart. Both turn
' lat/long into drawing coordinates by moving one temporary CogoPoint and reading its Location,
' then erase it before commit. Both report progress through ResultsSatellite or ResultsTerrain,
' calling DoEvents so the text can repaint.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Windows
Imports System.Windows.Input
Imports Microsoft.Win32
Imports System.Linq
Imports System.ComponentModel
Imports System.Net
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Threading.Tasks
Imports System.Collections.Concurrent

Public Class GoogleMapsModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Template file name, resolved to a full path through Util.GetFileLocation before it is read.
    ''' </summary>
    Public Const BaseURL = "GoogleMaps.html"
    Private _apiKey As String
    Private _url As String
    Private _lat As Double
    Private _long As Double
    Private _htmlDoc As HtmlDocument
    ''' <summary>
    ''' Path of the page last written by CreateHTMLPage, kept so the next call can delete it;
    ''' Nothing until the first page exists.
    ''' </summary>
    Private _lastPagePath As String


    Public Property ApiKey As String
        Get
            Return _apiKey
        End Get
        Set(value As String)
            SetProperty(_apiKey, value, "ApiKey")
        End Set
    End Property

    ''' <summary>
    ''' Fills the template's "{ lat }", "{ long }" and "{APIKEY}" placeholders and writes a new
    ''' page. GetTempFileName creates an empty file of its own, which is removed, and the page goes
    ''' to that name plus ".html". The page written by the previous call is removed. Setting URL
    ''' raises the change notice that lets the view load the page.
    ''' </summary>
    Private Sub CreateHTMLPage()
        ' Each template line passes through all three replacements in turn, and a line without
        ' placeholders comes out unchanged.
        Dim output = File.ReadAllLines(Util.GetFileLocation(BaseURL)).Select(Function(x) x.Replace("{ lat }", Latitude.ToString()).Replace("{ long }", Longitude.ToString()).Replace("{APIKEY}", ApiKey)).ToList()
        Dim tempName = IO.Path.GetTempFileName()
        File.Delete(tempName)
        Dim path = tempName + ".html"
        File.WriteAllLines(path, output)
        If _lastPagePath IsNot Nothing AndAlso File.Exists(_lastPagePath) Then File.Delete(_lastPagePath)
        _lastPagePath = path
        URL = path
    End Sub

    Private Function GetUrl() As String
        Return BaseURL
    End Function

    Public Property URL As String
        Get
            Return _url
        End Get
        Set(value As String)
            SetProperty(_url, value, "URL")
        End Set
    End Property
    Public Property Latitude As Double
        Get
            Return _lat
        End Get
        Set(value As Double)
            SetProperty(_lat, value, "Latitude")
        End Set
    End Property
    Public Property Longitude As Double
        Get
            Return _long
        End Get
        Set(value As Double)
            _long = value
        End Set
    End Property

    Public Property HtmlDoc As HtmlDocument
        Get
            Return _htmlDoc
        End Get
        Set(value As HtmlDocument)
            SetProperty(_htmlDoc, value, "HtmlDoc")
        End Set
    End Property

    Public Property FileName As String
    Private _saveFolder As String
    Public Property SaveFolder As String
        Get
            Return _saveFolder
        End Get
        Set(value As String)
            SetProperty(_saveFolder, value, "SaveFolder")
        End Set
    End Property

    Private _importSatellite As Boolean
    Public Property ImportSatellite As Boolean
        Get
            Return _importSatellite
        End Get
        Set(value As Boolean)
            SetProperty(_importSatellite, value, "ImportSatellite")
        End Set
    End Property
    Private _importTerrain As Boolean
    Public Property ImportTerrain As Boolean
        Get
            Return _importTerrain
        End Get
        Set(value As Boolean)
            SetProperty(_importTerrain, value, "ImportTerrain")
        End Set
    End Property

    Private _browserVisibility As System.Windows.Visibility
    Public Property BrowserVisibility As System.Windows.Visibility
        Get
            Return _browserVisibility
        End Get
        Set(value As System.Windows.Visibility)
            SetProperty(_browserVisibility, value, "BrowserVisibility")
        End Set
    End Property

    Private _resultsVisibility As System.Windows.Visibility
    Public Property ResultsVisibility As System.Windows.Visibility
        Get
            Return _resultsVisibility
        End Get
        Set(value As System.Windows.Visibility)
            SetProperty(_resultsVisibility, value, "ResultsVisibility")
        End Set
    End Property


    ''' <summary>
    ''' Each point in centerWorldCoordPts is the center of one image in the world coordinates used
    ''' by WorldCoordToPixelXY. Height spans X and width spans Y in those units, and importZoom is
    ''' the zoom for every conversion. All images share one transaction, so a failure before Commit
    ''' leaves none of them in the drawing.
    ''' </summary>
    Public Sub CreateGridImages(centerWorldCoordPts As List(Of Point2d), height As Double, width As Double, importZoom As Integer)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civilDoc = CivilApplication.ActiveDocument
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' The drawing's image dictionary is created on first use, so every RasterImageDef has
            ' a place to go.
            Dim imageDictId = RasterImageDef.GetImageDictionary(db)
            If (imageDictId.IsNull) Then
                imageDictId = RasterImageDef.CreateImageDictionary(db)
            End If
            Dim imageDict As DBDictionary = TryCast(imageDictId.GetObject(OpenMode.ForRead), DBDictionary)

            ' A throwaway CogoPoint serves as a converter: setting its Latitude and Longitude in
            ' radians moves it, and its Location then gives the matching drawing coordinates. The
            ' same point is reused for every corner, so each Location is read right after its own
            ' pair is set.
            Dim cogoPointID = civilDoc.CogoPoints.Add(New Point3d(), True)
            Dim cgPoint As CogoPoint = TryCast(cogoPointID.GetObject(OpenMode.ForWrite), CogoPoint)
            Dim count As Integer = 0
            For Each pt In centerWorldCoordPts
                'Convert the center point + or - X and Or Y to a latlong point. 
                ResultsSatellite = "Importing Satellite Images: " & count.ToString("0") & " of " & centerWorldCoordPts.Count.ToString("0")
                ' DoEvents lets the status text repaint while this loop holds the UI thread.
                System.Windows.Forms.Application.DoEvents()
                ' The center point goes to pixel XY and back at importZoom, giving the image
                ' center in degrees with latitude in X and longitude in Y.
                Dim topLeftPixel = pt.WorldCoordToPixelXY(importZoom)

                Dim centerLatLongPt = topLeftPixel.PixelXYToLatLong(importZoom)

                ' Results come back in degrees. The "* Math.PI / 180.0" lines below turn them into
                ' the radians CogoPoint expects, using X as latitude and Y as longitude. This model
                ' offers no image type: tiles are asked for as png and saved with the .png suffix.
                Dim imgNewItem As New GoogleMapsImage(centerLatLongPt, importZoom, SaveFolder, FileName, ApiKey, ".png", "png")
                'Get the 4 corners of the image based on distance from the center
                Dim ySouthWorldCoord As Double = pt.Y + width / 2.0
                ' Corners lie half the width above and below pt.Y and half the height left and
                ' right of pt.X, and the larger Y is the one called south. Example: center (1000,
                ' 2000) with height 640 and width 640 gives west 680, east 1320, north 1680 and
                ' south 2320.
                Dim yNorthWorldCoord As Double = pt.Y - width / 2.0
                Dim xWestWorldCoord As Double = pt.X - height / 2.0
                Dim xEastWorldCoord As Double = pt.X + height / 2.0

                'get the center Lat/Long Point
                cgPoint.Latitude = centerLatLongPt.X * Math.PI / 180.0
                cgPoint.Longitude = centerLatLongPt.Y * Math.PI / 180.0

                ' Location is read at once, since the next corner moves the same CogoPoint.
                imgNewItem.CenterPoint = cgPoint.Location
                'bottom left
                Dim bottomLeftPixel = New Point2d(xWestWorldCoord, ySouthWorldCoord).WorldCoordToPixelXY(importZoom)
                Dim bottomLeftLatLongPt = bottomLeftPixel.PixelXYToLatLong(importZoom)
                cgPoint.Latitude = bottomLeftLatLongPt.X * Math.PI / 180.0
                cgPoint.Longitude = bottomLeftLatLongPt.Y * Math.PI / 180.0
                imgNewItem.BottomLeftPoint = cgPoint.Location

                'top left
                Dim topLeftPixel1 = New Point2d(xWestWorldCoord, yNorthWorldCoord).WorldCoordToPixelXY(importZoom)
                Dim topLeftLatLongPt = topLeftPixel1.PixelXYToLatLong(importZoom)
                cgPoint.Latitude = topLeftLatLongPt.X * Math.PI / 180.0
                cgPoint.Longitude = topLeftLatLongPt.Y * Math.PI / 180.0
                imgNewItem.TopLeftPoint = cgPoint.Location

                'top right
                Dim topRightPixel = New Point2d(xEastWorldCoord, yNorthWorldCoord).WorldCoordToPixelXY(importZoom)
                Dim topRightLatLongPt = topRightPixel.PixelXYToLatLong(importZoom)
                cgPoint.Latitude = topRightLatLongPt.X * Math.PI / 180.0
                cgPoint.Longitude = topRightLatLongPt.Y * Math.PI / 180.0
                imgNewItem.TopRightPoint = cgPoint.Location

                'bottom right
                Dim bottomRightPixel = New Point2d(xEastWorldCoord, ySouthWorldCoord).WorldCoordToPixelXY(importZoom)
                Dim bottomRightLatLongPt = bottomRightPixel.PixelXYToLatLong(importZoom)
                cgPoint.Latitude = bottomRightLatLongPt.X * Math.PI / 180.0
                cgPoint.Longitude = bottomRightLatLongPt.Y * Math.PI / 180.0
                imgNewItem.BottomRightPoint = cgPoint.Location

                ' Adds the image definition and its model-space raster inside this method's
                ' transaction.
                AddImageData(db, tr, imageDict, imgNewItem)
                count = count + 1
            Next
            ResultsSatellite = "Importing Satellite Images: Done"
            System.Windows.Forms.Application.DoEvents()

            ' The helper point is erased before commit, so only the rasters remain in the drawing.
            cgPoint.Erase()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Attaches the file at FinalFileLocation as a RasterImageDef keyed by its file name without
    ''' extension, then places a RasterImage in model space that spans the stored corners. The
    ''' caller owns tr and must commit it; imageDict may arrive open for read and is upgraded here
    ''' when needed.
    ''' </summary>
    Friend Shared Sub AddImageData(ByVal db As Database, ByVal tr As Transaction, ByVal imageDict As DBDictionary, ByVal imageSatellite As GoogleMapsImage)
        ' Create a new RasterImageDef object.
        ' This defines both the file name of the
        ' image and also the raster image "file".

        Dim acRasterDef As RasterImageDef = New RasterImageDef()
            ' Set the source for the image file.

            acRasterDef.SourceFileName = imageSatellite.FinalFileLocation

            ' Load the image into memory.
            'In order to display and plot an attached raster image, the image definition object must be loaded into memory.
            Call acRasterDef.Load()
            'Open the image dictionary for writing.
            If Not imageDict.IsWriteEnabled Then imageDict.UpgradeOpen()

            ' Add the image definition object to the RasterImageDef dictionary within the drawing.
            Dim acImageDictID As ObjectId = imageDict.SetAt(Path.GetFileNameWithoutExtension(imageSatellite.FinalFileLocation), acRasterDef)

            ' Make the transaction aware of the new Raster Image Def object.
            tr.AddNewlyCreatedDBObject(acRasterDef, True)

        ' Create the new RasterImage object that will be a visible instance
        ' linked to the RasterImageDef object that is the "file" definition.

        Dim acRaster = New RasterImage()
        ' The raster refers to its definition by dictionary id; AssociateRasterDef at the end
        ' links the two once the raster is in the database.
        acRaster.ImageDefId = acImageDictID

        ' The orientation's origin is the bottom-left corner, its X vector runs along the bottom
        ' edge and its Y vector up the left edge. Their lengths set the drawn size, and any
        ' rotation between the corners carries over. Example: corners (0,0), (500,0) and (0,400)
        ' give a 500 by 400 unit image.
        Dim bottomVector = imageSatellite.BottomLeftPoint.GetVectorTo(imageSatellite.BottomRightPoint)
            Dim leftVector = imageSatellite.BottomLeftPoint.GetVectorTo(imageSatellite.TopLeftPoint)

            Dim imagePosition = New CoordinateSystem3d(imageSatellite.BottomLeftPoint, bottomVector, leftVector)

            acRaster.Orientation = imagePosition

            acRaster.ShowImage = True

        ' Add the new object to the block table record and the transaction.
        Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
        btr.AppendEntity(acRaster)
            tr.AddNewlyCreatedDBObject(acRaster, True)

            RasterImage.EnableReactors(True)

            acRaster.AssociateRasterDef(acRasterDef)
    End Sub
    ''' <summary>
    ''' Points carry latitude in X and longitude in Y, in degrees. The box is measured, rounded up
    ''' to 30 m steps and covered by north-south paths 30 m apart. Each path is sampled by the
    ''' Elevation API with numberWidthSquares samples, and the returned elevations become vertices
    ''' of a new TIN surface.
    ''' </summary>
    Public Sub CreateSurface(centerLatLongPt As Point2d, southWestLatLongPt As Point2d, northEastLatLongPt As Point2d)
        ' Holding latitude fixed and changing longitude puts the east-west extent into distance;
        ' the next line holds longitude and changes latitude for the north-south extent in
        ' distanceWidth.
        Dim distance As Double = GetDistance(southWestLatLongPt.Y, southWestLatLongPt.X, northEastLatLongPt.Y, southWestLatLongPt.X)
        Dim distanceWidth As Double = GetDistance(southWestLatLongPt.Y, southWestLatLongPt.X, southWestLatLongPt.Y, northEastLatLongPt.X)
        ' Both extents round up to a multiple of 30 m, so the floor below gives an exact count.
        ' Example: 95 m east-west gives 120 m and numberSquares 4; 200 m north-south gives 210 m
        ' and numberWidthSquares 7.
        distance = (Math.Ceiling((distance / 30))) * 30
        distanceWidth = (Math.Ceiling((distanceWidth / 30))) * 30
        Dim numberWidthSquares = Convert.ToInt32(Math.Floor(distanceWidth / 30))
        Dim numberSquares = Convert.ToInt32(Math.Floor(distance / 30))
        'Widht is the x plane, height is the y plane.
        Dim centerPtA As Point2d = GetPolarPointLatLong(distanceWidth / 2, centerLatLongPt, 0)
        Dim centerPtB As Point2d = GetPolarPointLatLong(distanceWidth / 2, centerLatLongPt, Math.PI)
        Dim CollectionPts As New List(Of Tuple(Of Point2d, Point2d))
        Dim countPts As Integer = numberWidthSquares 'for the first center point of width
        CollectionPts.Add(New Tuple(Of Point2d, Point2d)(centerPtA, centerPtB))
        'project it out until distance is larger than the distance we need from distance.
        For i As Integer = 1 To Convert.ToInt32(Math.Floor(numberSquares / 2))
            Dim ptA As Point2d = GetPolarPointLatLong(30 * i, centerPtA, Math.PI * 1.5)
            Dim ptB As Point2d = GetPolarPointLatLong(30 * i, centerPtA, Math.PI / 2)
            Dim ptC As Point2d = GetPolarPointLatLong(30 * i, centerPtB, Math.PI * 1.5)
            Dim ptD As Point2d = GetPolarPointLatLong(30 * i, centerPtB, Math.PI / 2)
            CollectionPts.Add(New Tuple(Of Point2d, Point2d)(ptA, ptC))
            CollectionPts.Add(New Tuple(Of Point2d, Point2d)(ptB, ptD))
            countPts += (numberWidthSquares * 2)
            ' countPts counts requested samples; the loop stops once it passes 100000 and keeps
            ' only the paths gathered so far.
            If countPts > 100000 Then Exit For
        Next
        ' Over the limit the user is asked whether to go on, and No ends the method before any
        ' request is sent or anything is written.
        If countPts > 100000 Then
            Dim dlgResult = Util.MessageBoxQuestion("Number of points based on the map is greather than the number allowed." & Environment.NewLine & "Only " & countPts.ToString("0") & " points will be imported." & Environment.NewLine & "Continue to import surface?")
            If dlgResult = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' ConcurrentStack accepts pushes from several threads at once, and its order follows
        ' completion, not path order.
        Dim allResults As New System.Collections.Concurrent.ConcurrentStack(Of GoogleMapsPathResult.Result)

        ResultsTerrain = "Importing Terrain: Collected Paths, starting to get data."
        System.Windows.Forms.Application.DoEvents()
        ' Paths are fetched in parallel. A failed download returns Nothing, so that path adds no
        ' points, and a response without results adds none either.
        Parallel.ForEach(CollectionPts, Sub(path)
                                            Dim point = GetPathPointsAsJSON(path.Item1, path.Item2, numberWidthSquares)
                                            If point Is Nothing Then Return
                                            Dim myE As GoogleMapsPathResult.Rootobject = JsonConvert.DeserializeObject(Of GoogleMapsPathResult.Rootobject)(point)
                                            If myE IsNot Nothing AndAlso myE.results IsNot Nothing Then allResults.PushRange(myE.results.ToArray)
                                        End Sub)
        ResultsTerrain = "Importing Terrain: Data Collected."
        System.Windows.Forms.Application.DoEvents()
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civilDoc = CivilApplication.ActiveDocument
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' Same CogoPoint conversion as in CreateGridImages, reused for every sample.
            Dim cogoPointID = civilDoc.CogoPoints.Add(New Point3d(), True)
            Dim cgPoint As CogoPoint = TryCast(cogoPointID.GetObject(OpenMode.ForWrite), CogoPoint)
            'Now that we have the top and the bottom/ left, create a surface from it.
            Dim surfaceID = TinSurface.Create("Google_" & Guid.NewGuid.ToString.Replace("{", "").Replace("}", ""), civilDoc.Styles.SurfaceStyles.First)
            Dim tinSurf As TinSurface = TryCast(surfaceID.GetObject(OpenMode.ForWrite), TinSurface)
            Dim pts3DCollection As New Point3dCollection()
            ResultsTerrain = "Importing Terrain: Adding Surface Data."
            System.Windows.Forms.Application.DoEvents()
            Dim count As Double = 0
            Dim isMetric = civilDoc.IsMetricDrawing
            ' Elevations come back in meters, so an imperial drawing multiplies by feet per meter:
            ' 3.2808333… for the US survey foot or 3.2808399… for the international foot. Example:
            ' 100 m becomes 328.083 or 328.084 ft.
            Dim zUnitConversion As Double = If(isMetric,
                                 1,
                                 If(civilDoc.Settings.DrawingSettings.UnitZoneSettings.ImperialToMetricConversion = Autodesk.Civil.ImperialToMetricConversionType.UsSurveyFoot, 3.2808333333333333, 3.2808398950131233))

            For Each result In allResults
                count = count + 1
                ResultsTerrain = "Importing Terrain: Adding Surface Data." & System.Environment.NewLine & count.ToString("0") & " to " & allResults.Count.ToString()
                System.Windows.Forms.Application.DoEvents()
                ' Each sample's lat/lng goes to radians for the CogoPoint; its Location gives X
                ' and Y, while Z comes from the elevation.
                cgPoint.Latitude = result.location.lat.ToRadians
                cgPoint.Longitude = result.location.lng.ToRadians
                pts3DCollection.Add(New Point3d(cgPoint.Location.X, cgPoint.Location.Y, If(isMetric,
                                                                        result.elevation,
                                                                        result.elevation * zUnitConversion)))
            Next
            ' All vertices go into the surface in one call after the loop.
            tinSurf.AddVertices(pts3DCollection)

            cgPoint.Erase()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Get distance between two geographical locations in meters.</summary>
    ''' <param name="longitude">First longitude</param>
    ''' <param name="latitude">First latitude</param>
    ''' <param name="otherLongitude">Second longitude</param>
    ''' <param name="otherLatitude">Second latitude</param>
    ''' <returns>Distance in meters</returns>
    Public Function GetDistance(longitude As Double, latitude As Double, otherLongitude As Double, otherLatitude As Double) As Double
        ' Haversine great-circle distance on a sphere of radius 6376500 m, with longitude before
        ' latitude in the arguments. Example: one degree of longitude along the equator gives
        ' about 111291 m.
        Const EarthRadius = 6376500
        Dim lat1 = latitude * (Math.PI / 180.0)
        Dim lon1 = longitude * (Math.PI / 180.0)
        Dim lat2 = otherLatitude * (Math.PI / 180.0)
        Dim deltaLon = otherLongitude * (Math.PI / 180.0) - lon1
        ' haversine is sin²(Δlat/2) + cos lat1 · cos lat2 · sin²(Δlon/2); atan2 turns it into the
        ' central angle in radians.
        Dim haversine = Math.Pow(Math.Sin((lat2 - lat1) / 2.0), 2.0) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(deltaLon / 2.0), 2.0)
        Return EarthRadius * (2.0 * Math.Atan2(Math.Sqrt(haversine), Math.Sqrt(1.0 - haversine)))
    End Function

    ''' <summary>
    ''' Moves distance meters from a point along a great circle at a bearing measured clockwise from
    ''' north (0 north, π/2 east, π south, 1.5π west). Input and output carry latitude in X and
    ''' longitude in Y, in degrees.
    ''' </summary>
    Public Function GetPolarPointLatLong(distance As Double, latLongDegrees As Point2d, bearingRadians As Double) As Point2d
        Const R As Double = 6376500
        Dim lat1 = latLongDegrees.X.ToRadians
        Dim lon1 = latLongDegrees.Y.ToRadians
        ' d is the angular distance in radians; 30 m gives about 4.70e-6.
        Dim d = distance / R
        Dim tc = bearingRadians
        Dim lat2 = Math.Asin(Math.Sin(lat1) * Math.Cos(d) + Math.Cos(lat1) * Math.Sin(d) * Math.Cos(tc))
        Dim dLon = Math.Atan2(Math.Sin(tc) * Math.Sin(d) * Math.Cos(lat1), Math.Cos(d) - Math.Sin(lat1) * Math.Sin(lat2))
        ' Shifting by π before Mod and back after wraps a longitude pushed past 180° east: 179.9°
        ' plus 0.2° gives 180.1°, then (360.1 mod 360) − 180 = −179.9°.
        Dim lon2 = (lon1 + dLon + Math.PI) Mod (2 * Math.PI) - Math.PI
        Return New Point2d(lat2.ToDegrees, lon2.ToDegrees)
    End Function

    ''' <summary>
    ''' Builds an Elevation API path request from start to end with samplePts samples. Points go as
    ''' "lat,lng" pairs joined by "|". On any download failure, Nothing is returned in place of the
    ''' JSON body.
    ''' </summary>
    Public Function GetPathPointsAsJSON(startLatLongPt As Point2d,
                                        endLatLongPt As Point2d,
                                        samplePts As Integer) As String
        Dim baseUrl As String = GoogleMapsImage.ServiceAddress & "/maps/api/elevation/json?path="
        ' InvariantCulture keeps a period as decimal mark, so a comma-decimal locale cannot blur
        ' the comma between lat and lng. Example tail: path=45.5,-73.6|45.6,-73.6&samples=7.
        Dim requestUrl As String = baseUrl &
                                   String.Join(",", startLatLongPt.X.ToString(System.Globalization.CultureInfo.InvariantCulture), startLatLongPt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "|" &
                                   String.Join(",", endLatLongPt.X.ToString(System.Globalization.CultureInfo.InvariantCulture), endLatLongPt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "&samples=" & samplePts.ToString("0") & "&key=" & ApiKey
        'Make a call using the web client and the URL from above
        Using client = New WebClient()

            Try
                ' Download the string
                Return client.DownloadString(requestUrl)

            Catch ex As Exception
                ' Callers treat Nothing as a path with no data.
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Key as last saved; OnCancelApiKey copies it back into ApiKey.
    ''' </summary>
    Public Property ApiKeySaved As String

    Private _apiKeyVisibility As System.Windows.Visibility

    Public Property APIKeyVisibility As System.Windows.Visibility
        Get
            Return _apiKeyVisibility
        End Get
        Set(value As System.Windows.Visibility)
            SetProperty(_apiKeyVisibility, value, "APIKeyVisibility")
        End Set
    End Property

    Private _resultsSatellite As String

    Public Property ResultsSatellite As String
        Get
            Return _resultsSatellite
        End Get
        Set(value As String)
            SetProperty(_resultsSatellite, value, "ResultsSatellite")
        End Set
    End Property

    Private _resultsTerrain As String
    Public Property ResultsTerrain As String
        Get
            Return _resultsTerrain
        End Get
        Set(value As String)
            SetProperty(_resultsTerrain, value, "ResultsTerrain")
        End Set
    End Property

#Region "Api Key Load Save"

    Private _oKApiKey As ICommand
    Public ReadOnly Property OKApiKey As ICommand
        Get
            ' The command is built on first read and the same instance is returned afterward.
            If _oKApiKey Is Nothing Then
                _oKApiKey = New RelayCommand(AddressOf OnOKApiKey)
            End If
            Return _oKApiKey
        End Get
    End Property

    ''' <summary>
    ''' The page is rebuilt with the new key before the key is saved. The key panel is hidden, which
    ''' keeps its layout space, and the browser is shown.
    ''' </summary>
    Private Sub OnOKApiKey()
        CreateHTMLPage()
        SaveApiKey()
        APIKeyVisibility = System.Windows.Visibility.Hidden
        BrowserVisibility = System.Windows.Visibility.Visible
        ResultsVisibility = System.Windows.Visibility.Hidden
    End Sub

    Private _cancelApiKey As ICommand
    Public ReadOnly Property CancelApiKey As ICommand
        Get
            If _cancelApiKey Is Nothing Then
                _cancelApiKey = New RelayCommand(AddressOf OnCancelApiKey)
            End If
            Return _cancelApiKey
        End Get
    End Property

    ''' <summary>
    ''' Edits are dropped by restoring the saved key. The page is not rebuilt, and the key panel is
    ''' collapsed rather than hidden.
    ''' </summary>
    Private Sub OnCancelApiKey()
        ApiKey = ApiKeySaved
        APIKeyVisibility = System.Windows.Visibility.Collapsed
        BrowserVisibility = System.Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Reads the key from HKCU\Software\Civil Essentials; a missing subkey or value gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetAPIKey() As String
        Dim userRoot As RegistryKey = Registry.CurrentUser
        Using softwareKey = userRoot.OpenSubKey("Software")
            Using essentialsKey = softwareKey.OpenSubKey("Civil Essentials")
                If essentialsKey IsNot Nothing Then
                    Return essentialsKey.GetValue("GoogleMapsAPIKey", "").ToString()
                Else
                    Return ""
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' CreateSubKey opens each key or creates it if absent, so the first save also creates the path
    ''' GetAPIKey reads.
    ''' </summary>
    Private Sub SaveApiKey()
        Dim userRoot As RegistryKey = Registry.CurrentUser
        Using softwareKey As RegistryKey = userRoot.CreateSubKey("Software")
            Using disclaimerKey As RegistryKey = softwareKey.CreateSubKey("Civil Essentials")
                disclaimerKey.SetValue("GoogleMapsAPIKey", ApiKey)
            End Using
        End Using
    End Sub


#End Region

End Class
