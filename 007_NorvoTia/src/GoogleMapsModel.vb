' A view model for a Civil 3D window that shows a Google map in a WebView2 control and imports
' what the map covers into the drawing. The user's API key is first checked against the Static
' Maps service and then stored under the current user's registry key, along with the save folder
' and image type. The key, latitude and longitude are also written into an HTML template, which is
' saved as a temporary page and loaded into the browser. CreateGridImages turns tile-system points
' into raster image definitions, and CreateSurface samples elevations along parallel north–south
' paths to build a TIN surface. Both methods work inside one transaction and use a temporary COGO
' point to convert latitude/longitude into drawing coordinates, and they report progress through
' ResultsSatellite and ResultsTerrain.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports Newtonsoft.Json

Imports System.Collections.Concurrent
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Threading.Tasks
Imports System.Windows.Input

Imports Autodesk.Windows
Imports Microsoft.Web.WebView2.Core


Partial Public Class GoogleMapsModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The window this model drives; OnCancelApiKey closes it, so it must be set before that
    ''' command can run.
    ''' </summary>
    Public Property ThisWindow As GoogleMapsWindow

    ''' <summary>
    ''' The name of the map page template; CreateHTMLPage resolves it to a full path through
    ''' Util.GetFileLocation and never changes the file itself.
    ''' </summary>
    Public Const BaseFileName As String = "GoogleMaps.html"

    ''' <summary>
    ''' The key the user is editing. It goes into the map page, each image request and each
    ''' elevation request, but it is only written to the registry after TestGoogleAPIKey accepts it.
    ''' </summary>
    Public Property ApiKey As String
        Set(ByVal value As String)
            SetProperty(_apiKey, value)
        End Set
        Get
            Return _apiKey
        End Get
    End Property
    Private _apiKey As String

    ''' <summary>
    ''' Builds the browser page from the template and points URL at it. LoadBrowser calls it, so
    ''' Latitude, Longitude and ApiKey must be set before the key is confirmed.
    ''' </summary>
    Private Sub CreateHTMLPage()
        ' Every line of the template is read and copied through, and only the three placeholder
        ' tokens are replaced, so the template must spell them exactly as "{ lat }", "{ long }"
        ' and "{APIKEY}".
        Dim html As String() = File.ReadAllLines(Util.GetFileLocation(BaseFileName))

        ' For example, a template line "center: { lat }, { long }" with Latitude 45.5 and
        ' Longitude -73.6 becomes "center: 45.5, -73.6" (shown with a period decimal separator).
        Dim newHtml = html _
            .Select(Function(x) x.Replace("{ lat }", Latitude.ToString).Replace("{ long }", Longitude.ToString).Replace("{APIKEY}", ApiKey)) _
            .ToList
        ' GetTempFileName reserves a unique name, whose empty file is removed; the .html extension
        ' on top of it lets the browser load the file as a web page. The previous page is removed.
        Dim tempName = Path.GetTempFileName
        File.Delete(tempName)
        Dim FilePath = tempName & ".html"
        IO.File.WriteAllLines(FilePath, newHtml)
        If _lastPagePath IsNot Nothing AndAlso File.Exists(_lastPagePath) Then File.Delete(_lastPagePath)
        _lastPagePath = FilePath
        ' Setting URL alone does not navigate; LoadURLPath reads it and sends the browser to this
        ' file.
        URL = FilePath
    End Sub
    ''' <summary>
    ''' The local path of the current map page, which LoadURLPath passes to CoreWebView2.Navigate.
    ''' </summary>
    Public Property URL As String
        Set(ByVal value As String)
            SetProperty(_url, value)
        End Set
        Get
            Return _url
        End Get
    End Property
    Private _url As String
    ''' <summary>
    ''' Remembers the page written last, so each rebuild deletes the old temporary file and only one
    ''' map page stays on disk per model.
    ''' </summary>
    Private _lastPagePath As String

    ''' <summary>
    ''' The map centre latitude in degrees, substituted into the page template.
    ''' </summary>
    Public Property Latitude As Double
        Set(ByVal value As Double)
            SetProperty(_lat, value)
        End Set
        Get
            Return _lat
        End Get
    End Property
    Private _lat As Double

    ''' <summary>
    ''' The map centre longitude in degrees, used the same way as Latitude.
    ''' </summary>
    Public Property Longitude As Double
    Public Property HtmlDoc As System.Windows.Forms.HtmlDocument
        Set(ByVal value As System.Windows.Forms.HtmlDocument)
            SetProperty(_htmlDoc, value)
        End Set
        Get
            Return _htmlDoc
        End Get
    End Property
    Private _htmlDoc As System.Windows.Forms.HtmlDocument

    ''' <summary>
    ''' Passed to each GoogleMapsImage together with SaveFolder when a grid of images is imported.
    ''' </summary>
    Public Property FileName As String

    ''' <summary>
    ''' The setter writes every non-empty value to the registry, so the next session starts from the
    ''' last folder chosen.
    ''' </summary>
    Public Property SaveFolder As String
        Set(ByVal value As String)
            SetProperty(_saveFolder, value)

            If Not String.IsNullOrEmpty(_saveFolder) Then
                SaveFolderLocation(_saveFolder)
            End If
        End Set
        Get
            Return _saveFolder
        End Get
    End Property
    Private _saveFolder As String

    Public Property ImportSatellite As Boolean
        Set(ByVal value As Boolean)
            SetProperty(_importSatellite, value)
        End Set
        Get
            Return _importSatellite
        End Get
    End Property
    Private _importSatellite As Boolean

    Public Property ImportTerrain As Boolean
        Set(ByVal value As Boolean)
            SetProperty(_importTerrain, value)
        End Set
        Get
            Return _importTerrain
        End Get
    End Property
    Private _importTerrain As Boolean

    Public Property BrowserVisibility As System.Windows.Visibility
        Set(ByVal value As System.Windows.Visibility)
            SetProperty(_browserVisibility, value)
        End Set
        Get
            Return _browserVisibility
        End Get
    End Property
    Private _browserVisibility As System.Windows.Visibility

    Public Property ResultsVisibility As System.Windows.Visibility
        Set(ByVal value As System.Windows.Visibility)
            SetProperty(_resultsVisibility, value)
        End Set
        Get
            Return _resultsVisibility
        End Get
    End Property
    Private _resultsVisibility As System.Windows.Visibility

    ''' <summary>
    ''' The setter also derives ImageFileSuffix and rewrites SaveFolder, so a single assignment
    ''' updates three values and may write to the registry.
    ''' </summary>
    Public Property ImageFileType As String
        Set(ByVal value As String)
            SetProperty(_imageFileType, value)
            ' The suffix is derived here instead of being bound, so it always matches the chosen
            ' type, for example "png8" gives ".png".
            ImageFileSuffix = GetImageSuffix(value)

            ' When the type changes, then change the File Name in case the 
            ' user has already selected a file name and the then changes the 
            ' file type.
            If (Not String.IsNullOrEmpty(SaveFolder)) Then
                ' The last four characters are treated as the old extension. For example,
                ' "C:\maps\area.jpg" with ".png" becomes "C:\maps\area.png", and going through the
                ' SaveFolder setter saves that value to the registry.
                SaveFolder = SaveFolder.Substring(0, SaveFolder.Length - 4) & ImageFileSuffix
            End If
        End Set
        Get
            Return _imageFileType
        End Get
    End Property
    Private _imageFileType As String

    ''' <summary>
    ''' The file extension (with its leading dot) that GetImageSuffix gives for ImageFileType,
    ''' handed to each GoogleMapsImage.
    ''' </summary>
    Public Property ImageFileSuffix As String
        Set(ByVal value As String)
            SetProperty(_imageFileSuffix, value)
        End Set
        Get
            Return _imageFileSuffix
        End Get
    End Property
    Private _imageFileSuffix As String

    ''' <summary>
    ''' Gates navigation: LoadURLPath only navigates while this is True. LoadBrowser sets it, and
    ''' OnChangeAPIKey clears it.
    ''' </summary>
    Public Property HasApiKeyBeenEntered As Boolean
        Set(ByVal value As Boolean)
            SetProperty(_hasApiKeyBeenEntered, value)
        End Set
        Get
            Return _hasApiKeyBeenEntered
        End Get
    End Property
    Private _hasApiKeyBeenEntered As Boolean

    ''' <summary>
    ''' Makes one image definition per centre point at the given tile zoom, all inside one
    ''' transaction that is committed only after the last image, so an exception part way through
    ''' keeps none of them.
    ''' </summary>
    Public Sub CreateGridImages(centerWorldCoordPts As List(Of Point2d), height As Double, width As Double, importZoom As Integer)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim IACDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        Using myTrans As Transaction = db.TransactionManager.StartTransaction

            ' Raster image definitions are stored in the drawing's image dictionary, so it is
            ' created when the drawing has none yet.
            Dim currentDictId As ObjectId = RasterImageDef.GetImageDictionary(db)
            If (currentDictId.IsNull) Then
                currentDictId = RasterImageDef.CreateImageDictionary(db)
            End If
            Dim imageDict As DBDictionary = TryCast(currentDictId.GetObject(OpenMode.ForRead), DBDictionary)

            'Create a cogo point; used only temporarily to get the lat/long coordinate. Erased later.
            Dim tempCogoId As ObjectId = IACDoc.CogoPoints.Add(Nothing, True)
            Dim tempCogoPt As CogoPoint = TryCast(tempCogoId.GetObject(OpenMode.ForWrite), CogoPoint)

            ' Counts the images already processed, for the progress text only.
            Dim nnn As Integer = 0

            For Each centerWorldCoordPt In centerWorldCoordPts

                ResultsSatellite = "Importing Satellite Images: " & nnn.ToString("0") & " of " & centerWorldCoordPts.Count.ToString("0")
                ' DoEvents lets the window repaint the progress text, because the loop runs on the
                ' UI thread and would otherwise block it.
                System.Windows.Forms.Application.DoEvents()


                ' Convert the center world coordinate to pixel Center XY
                Dim latLongCoord As Point2d = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(centerWorldCoordPt, importZoom), importZoom)

                ' The centre is snapped through pixel XY at importZoom before becoming
                ' latitude/longitude, so the image request and the placement use the same
                ' tile-system centre.
                Dim gMapImage As New GoogleMapsImage(latLongCoord, importZoom, SaveFolder, FileName, ApiKey, ImageFileSuffix, ImageFileType)

                ' The corners are offset by half the height along X and half the width along Y
                ' from the centre point. Each corner then goes through the same
                ' world-to-pixel-to-lat/long conversion as the centre.
                Dim xMinCoord As Double = centerWorldCoordPt.Y + width / 2
                Dim xMaxCoord As Double = centerWorldCoordPt.Y - width / 2
                Dim yMinCoord As Double = centerWorldCoordPt.X - height / 2
                Dim yMaxCoord As Double = centerWorldCoordPt.X + height / 2

                ' Center Point
                tempCogoPt.Latitude = latLongCoord.X * Math.PI / 180
                tempCogoPt.Longitude = latLongCoord.Y * Math.PI / 180
                ' Reading Location after setting Latitude and Longitude in radians gives the
                ' drawing position for that geographic point. One reused COGO point does this
                ' conversion for all five points of every image.
                gMapImage.CenterPoint = tempCogoPt.Location

                'Bottom Left Point
                Dim blLatLng As Point2d = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(New Point2d(yMinCoord, xMinCoord), importZoom), importZoom)
                ' Latitude and longitude come back in degrees from TileSystem, while the COGO
                ' point takes radians, hence the π/180 factor.
                tempCogoPt.Latitude = blLatLng.X * Math.PI / 180
                tempCogoPt.Longitude = blLatLng.Y * Math.PI / 180
                gMapImage.BottomLeftPoint = tempCogoPt.Location

                'Top left Point
                Dim tlLatLng As Point2d = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(New Point2d(yMinCoord, xMaxCoord), importZoom), importZoom)
                tempCogoPt.Latitude = tlLatLng.X * Math.PI / 180
                tempCogoPt.Longitude = tlLatLng.Y * Math.PI / 180
                gMapImage.TopLeftPoint = tempCogoPt.Location

                'Top right Point
                Dim trLatLng As Point2d = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(New Point2d(yMaxCoord, xMaxCoord), importZoom), importZoom)
                tempCogoPt.Latitude = trLatLng.X * Math.PI / 180
                tempCogoPt.Longitude = trLatLng.Y * Math.PI / 180
                gMapImage.TopRightPoint = tempCogoPt.Location

                'Bottom right Point
                Dim brLatLng As Point2d = TileSystem.PixelXYToLatLong(TileSystem.WorldCoordToPixelXY(New Point2d(yMaxCoord, xMinCoord), importZoom), importZoom)
                tempCogoPt.Latitude = brLatLng.X * Math.PI / 180
                tempCogoPt.Longitude = brLatLng.Y * Math.PI / 180
                gMapImage.BottomRightPoint = tempCogoPt.Location

                ' Receives the open transaction and dictionary, so everything it adds becomes part
                ' of this method's single commit.
                CivilEssentials.GoogleMapsModel.AddImageData(db, myTrans, imageDict, gMapImage)

                nnn += 1
            Next
            ResultsSatellite = "Importing Satellite Images: Done"
            System.Windows.Forms.Application.DoEvents()

            ' The helper point is erased before the commit, so it never stays in the drawing's
            ' point list.
            tempCogoPt.Erase()
            myTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a new TIN surface from Elevation API samples covering the area between the south-west
    ''' and north-east corners, with about 30 m between samples in both directions. The Point2d
    ''' values hold latitude in X and longitude in Y, both in degrees.
    ''' </summary>
    Public Sub CreateSurface(centerLatLongPt As Point2d, southWestLatLongPt As Point2d, northEastLatLongPt As Point2d)
        ' Passing the same latitude twice and differing only in longitude measures the east–west
        ' width along the south-west latitude, in metres.
        Dim distBetweenLatLongY As Double = GetDistance(southWestLatLongPt.Y, southWestLatLongPt.X, northEastLatLongPt.Y, southWestLatLongPt.X)
        ' Passing the same longitude twice and differing only in latitude measures the north–south
        ' height, in metres.
        Dim distBetweenLongLongX As Double = GetDistance(southWestLatLongPt.Y, southWestLatLongPt.X, southWestLatLongPt.Y, northEastLatLongPt.X)

        ' Get nicer results by rounding to nearest 30
        distBetweenLatLongY = Math.Ceiling(distBetweenLatLongY / 30) * 30
        ' Rounding up to a multiple of 30 means each count below equals the distance divided by
        ' 30, rounded up. For example, 95 m becomes 120 m and then 4 steps.
        distBetweenLongLongX = Math.Ceiling(distBetweenLongLongX / 30) * 30

        ' numOfPointsX, taken from the north–south height, is the sample count for each path;
        ' numOfPointsY, taken from the east–west width, sets how many paths are made.
        Dim numOfPointsX As Integer = Convert.ToInt32(Math.Floor(distBetweenLongLongX / 30))
        Dim numOfPointsY As Integer = Convert.ToInt32(Math.Floor(distBetweenLatLongY / 30))

        ' Get two points along the center line running North to South.
        Dim topLatLongPoint As Point2d = GetPolarPointLatLong(distBetweenLongLongX / 2, centerLatLongPt, 0)
        ' Bearing 0 points north and π points south, so the first path is the centre line spanning
        ' the full north–south height.
        Dim bottomLatLongPoint As Point2d = GetPolarPointLatLong(distBetweenLongLongX / 2, centerLatLongPt, Math.PI)

        ' These are all the start and end points. Since the Google Elevation API allows receives them as
        ' requests, those are sent in batch, not one at a time.
        Dim pathList As New List(Of Tuple(Of Point2d, Point2d))

        ' A running estimate of the samples requested, starting with the one centre path.
        Dim ultimateCoordNum As Integer = numOfPointsX

        pathList.Add(New Tuple(Of Point2d, Point2d)(topLatLongPoint, bottomLatLongPoint))

        ' Each pass adds two paths, 30 m × xLoop to the west and to the east. For example, 95 m
        ' wide and 61 m tall gives 4 and 3, so 2 passes make 5 paths of 3 samples each, and the
        ' estimate is 3 + 2 × 6 = 15.
        For xLoop As Integer = 1 To Convert.ToInt32(Math.Floor(numOfPointsY / 2))

            ' Bearing 3π/2 is west and π/2 is east. Both ends of one path are moved the same way,
            ' so each path stays parallel to the centre line.
            Dim tlLatLng As Point2d = GetPolarPointLatLong(30 * xLoop, topLatLongPoint, (3 * Math.PI) / 2)
            Dim trLatLng As Point2d = GetPolarPointLatLong(30 * xLoop, topLatLongPoint, Math.PI / 2)
            Dim bRLatLng As Point2d = GetPolarPointLatLong(30 * xLoop, bottomLatLongPoint, (3 * Math.PI) / 2)
            Dim bLLatLng As Point2d = GetPolarPointLatLong(30 * xLoop, bottomLatLongPoint, Math.PI / 2)

            pathList.Add(New Tuple(Of Point2d, Point2d)(tlLatLng, bRLatLng))
            pathList.Add(New Tuple(Of Point2d, Point2d)(trLatLng, bLLatLng))

            ' Get the approximate of number of coordinates sent in the batch request.
            ultimateCoordNum = ultimateCoordNum + (numOfPointsX * 2)
            ' The loop stops adding paths once the estimate passes 100000, which caps how many
            ' requests are sent.
            If (ultimateCoordNum > 100000) Then
                Exit For
            End If
        Next

        ' Evaluate if the coordinate were included, if No, then don't import other wise import.
        If ultimateCoordNum > 100000 Then
            ' The prompt only appears when the cap stopped the loop; answering No returns before
            ' any request is made.
            If (Util.MessageBoxQuestion("Number of points based on the map is greather than the number allowed." & Environment.NewLine &
                              "Only " & ultimateCoordNum.ToString("0") & " points will be imported." & Environment.NewLine &
                              "Continue to import surface?") = System.Windows.Forms.DialogResult.No) Then
                Return
            End If
        End If

        ' Since this asynchronous, use a ConccurrentStack (done this way instead of using
        ' List(Of Result), due to the fact that .AddRange cannot be used with 
        ' a ConcurrentStack.
        Dim pathResultConStack As New ConcurrentStack(Of GoogleMapsPathResult.Result)

        ' From here, network calls run before any drawing change, so a failed download only means
        ' fewer points later.
        ResultsTerrain = "Importing Terrain: Collected Paths, starting to get data."
        System.Windows.Forms.Application.DoEvents()

        ' One Elevation API request runs per path, concurrently, so results land in the stack in
        ' no fixed order. A path whose download fails gives Nothing and adds no results.
        Parallel.ForEach(pathList,
                        Sub(path)
                            ' Handle the values inside of the function, so that the ConcurrentStack
                            ' predominately gets used.
                            Dim json = GetPathPointsAsJSON(path.Item1, path.Item2, numOfPointsX)
                            ' GetPathPointsAsJSON returns Nothing on any download error, and that
                            ' path is skipped without stopping the others.
                            If json Is Nothing Then Return
                            Dim pathResult As GoogleMapsPathResult.Rootobject = JsonConvert.DeserializeObject(Of GoogleMapsPathResult.Rootobject)(json)
                            ' PushRange adds a whole path's samples in one thread-safe call. A
                            ' response without results adds nothing.
                            If pathResult IsNot Nothing AndAlso pathResult.results IsNot Nothing Then pathResultConStack.PushRange(pathResult.results.ToArray)
                        End Sub)

        ResultsTerrain = "Importing Terrain: Data Collected."
        System.Windows.Forms.Application.DoEvents()

        ' Add results to pointcollection and then user that for the surface.
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim tempCogoId As ObjectId

        Using myTrans As Transaction = db.TransactionManager.StartTransaction
            Dim cogoPtCol As CogoPointCollection = civDoc.CogoPoints
            tempCogoId = cogoPtCol.Add(Nothing, True)
            Dim tempCogoPt As CogoPoint = TryCast(tempCogoId.GetObject(OpenMode.ForWrite), CogoPoint)

            'Add Surface and its Data.
            Dim surfaceName As String = "Google_"
            ' A new GUID is appended to the name so repeated imports never clash. The surface uses
            ' the first surface style in the drawing, which must have at least one.
            Dim surfaceId As ObjectId = TinSurface.Create(surfaceName & Guid.NewGuid.ToString().Replace("{", "").Replace("}", ""), civDoc.Styles.SurfaceStyles.First)
            Dim newSurface As TinSurface = TryCast(surfaceId.GetObject(OpenMode.ForWrite), TinSurface)
            Dim point3dCol As New Point3dCollection

            ResultsTerrain = "Importing Terrain: Adding Surface Data."
            System.Windows.Forms.Application.DoEvents()

            Dim inc As Double = 0
            Dim isMetricDrawing As Boolean = CivilDocumentExtensions.IsMetricDrawing(civDoc)
            ' Elevations are taken as metres and, in an imperial drawing, multiplied by this
            ' factor to give feet: 3.2808333… feet per metre for US survey feet, otherwise
            ' 3.2808398… for international feet. In a metric drawing the factor is 1.
            Dim feetToMetersConversion As Double = If(isMetricDrawing, 1.0, If(civDoc.Settings.DrawingSettings.UnitZoneSettings.ImperialToMetricConversion = Autodesk.Civil.ImperialToMetricConversionType.UsSurvey, 3.2808333333333333, 3.280839895013123))

            ' The stack is walked as a snapshot, in the reverse of the push order. The surface
            ' does not depend on point order.
            For Each pathRes As GoogleMapsPathResult.Result In pathResultConStack
                inc += 1

                ResultsTerrain = "Importing Terrain: Adding Surface Data." & Environment.NewLine &
                inc.ToString("0") & " to " & pathResultConStack.Count.ToString
                System.Windows.Forms.Application.DoEvents()

                tempCogoPt.Latitude = pathRes.location.lat.ToRadians
                tempCogoPt.Longitude = pathRes.location.lng.ToRadians
                ' The same temporary COGO point trick as in CreateGridImages turns each sample's
                ' latitude/longitude into drawing X and Y; Z is the converted elevation.
                point3dCol.Add(New Point3d(tempCogoPt.Location.X, tempCogoPt.Location.Y, If(isMetricDrawing, pathRes.elevation, pathRes.elevation * feetToMetersConversion)))
            Next

            ' All vertices are added in one call after the loop, instead of one at a time.
            newSurface.AddVertices(point3dCol)
            tempCogoPt.Erase()
            myTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Calculate distance between two latitude longitude coordinates in metres
    ''' </summary>
    ''' <param name="longitude"></param>
    ''' <param name="latitude"></param>
    ''' <param name="otherLongitude"></param>
    ''' <param name="otherLatitude"></param>
    ''' <returns></returns>
    Function GetDistance(ByVal longitude As Double, ByVal latitude As Double, ByVal otherLongitude As Double, ByVal otherLatitude As Double) As Double

        ' This is the haversine great-circle formula. Note the parameter order: longitude comes
        ' before latitude.
        Dim lat1 = latitude * (Math.PI / 180.0)
        Dim lon1 = longitude * (Math.PI / 180.0)
        Dim lat2 = otherLatitude * (Math.PI / 180.0)
        Dim deltaLon = otherLongitude * (Math.PI / 180.0) - lon1
        Dim haversine = Math.Pow(Math.Sin((lat2 - lat1) / 2.0), 2.0) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(deltaLon / 2.0), 2.0)

        ' 6376500 m is the sphere radius used here and in GetPolarPointLatLong. For example, one
        ' degree of latitude gives 6376500 × π/180 ≈ 111291 m.
        Return 6376500.0 * (2.0 * Math.Atan2(Math.Sqrt(haversine), Math.Sqrt(1.0 - haversine)))

    End Function

    ''' <summary>
    ''' Gets the polar coordinates, given some lat long degrees, distance in meters and bearing angle in radians.
    ''' </summary>
    ''' <returns></returns>
    Function GetPolarPointLatLong(distance As Double, latLongDegrees As Point2d, bearingRadians As Double) As Point2d
        ' This uses the same radius as GetDistance, so a distance measured there and walked here
        ' agree.
        Dim earthRadius As Double = 6376500.0
        Dim lat1 As Double = latLongDegrees.X.ToRadians
        Dim lon1 As Double = latLongDegrees.Y.ToRadians
        Dim angularDist As Double = distance / earthRadius
        Dim bearing As Double = bearingRadians

        ' The spherical destination formulas give the latitude reached after moving the angular
        ' distance along the bearing. The longitude is an offset that is added to lon1 below.
        Dim lat As Double = Math.Asin(Math.Sin(lat1) * Math.Cos(angularDist) + Math.Cos(lat1) * Math.Sin(angularDist) * Math.Cos(bearing))
        Dim lon As Double = Math.Atan2(Math.Sin(bearing) * Math.Sin(angularDist) * Math.Cos(lat1), Math.Cos(angularDist) - Math.Sin(lat1) * Math.Sin(lat))
        ' This wraps the longitude back into the ±π range. For example, a start at 179° plus a 2°
        ' offset gives (181 + 180) Mod 360 − 180 = −179°.
        Dim lonDeg As Double = (lon1 + lon + Math.PI) Mod (2 * Math.PI) - Math.PI

        Return New Point2d(lat.ToDegrees, lonDeg.ToDegrees)
    End Function

    ''' <summary>
    ''' Returns a JSON.
    ''' </summary>
    ''' <returns></returns>
    Function GetPathPointsAsJSON(startLatLongPt As Point2d, endLatLongPt As Point2d, samplePts As Integer) As String
        ' Builds an Elevation API request that samples a straight path between two points.
        Dim baseUrl As String = GoogleMapsImage.ServiceAddress & "/maps/api/elevation/json?path="
        ' The coordinates are formatted with the invariant culture, so a comma decimal separator
        ' can never mix into the "lat,lng" pairs.
        Dim Path As String = baseUrl & String.Join(",", {startLatLongPt.X.ToString(Globalization.CultureInfo.InvariantCulture), startLatLongPt.Y.ToString(Globalization.CultureInfo.InvariantCulture)}) &
            "|" & String.Join(",", {endLatLongPt.X.ToString(Globalization.CultureInfo.InvariantCulture), endLatLongPt.Y.ToString(Globalization.CultureInfo.InvariantCulture)}) &
            "&samples=" & samplePts.ToString("0") &
            "&key=" & ApiKey


        Using Client As New WebClient
            Try
                ' Any failure (network, timeout, bad status) is caught and returned as Nothing,
                ' which the parallel loop in CreateSurface skips.
                Return Client.DownloadString(Path)
            Catch ex As Exception
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The last key that was confirmed. OnCancelApiKey copies it back into ApiKey to undo
    ''' unconfirmed edits.
    ''' </summary>
    Public Property ApiKeySaved As String
        Get
            Return _ApiKeySaved
        End Get
        Set(value As String)
            _ApiKeySaved = value
        End Set
    End Property
    Private _ApiKeySaved As String

    ''' <summary>
    ''' Together with BrowserVisibility and ResultsVisibility, this switches the window between key
    ''' entry and map view.
    ''' </summary>
    Public Property APIKeyVisibility As System.Windows.Visibility
        Set(ByVal value As System.Windows.Visibility)
            SetProperty(_apiKeyVisibility, value)
        End Set
        Get
            Return _apiKeyVisibility
        End Get
    End Property
    Private _apiKeyVisibility As System.Windows.Visibility

    ''' <summary>
    ''' Progress text for the image import, updated inside the CreateGridImages loop.
    ''' </summary>
    Public Property ResultsSatellite As String
        Set(ByVal value As String)
            SetProperty(_resultsSatellite, value)
        End Set
        Get
            Return _resultsSatellite
        End Get
    End Property
    Private _resultsSatellite As String

    ''' <summary>
    ''' Progress text for the terrain import, updated at each stage of CreateSurface.
    ''' </summary>
    Public Property ResultsTerrain As String
        Set(ByVal value As String)
            SetProperty(_resultsTerrain, value)
        End Set
        Get
            Return _resultsTerrain
        End Get
    End Property
    Private _resultsTerrain As String

    ''' <summary>
    ''' The command is created on first access and reused after that.
    ''' </summary>
    Public ReadOnly Property OKApiKey As ICommand
        Get
            If _oKApiKey Is Nothing Then
                _oKApiKey = New RelayCommand(AddressOf OnOKApiKey)
            End If
            Return _oKApiKey
        End Get
    End Property
    Private _oKApiKey As ICommand

    Private Sub OnOKApiKey()
        ' The order matters: LoadBrowser sets HasApiKeyBeenEntered and rebuilds URL, and only then
        ' can LoadURLPath navigate. A key that fails the test changes nothing.
        If TestGoogleAPIKey(ApiKey) Then
            SaveApiKey()
            LoadBrowser()

            ApiKeySaved = ApiKey

            ' Load URL into the Browser.
            LoadURLPath()
        End If
    End Sub
    ''' <summary>
    ''' This command switches the window back to key entry.
    ''' </summary>
    Public ReadOnly Property ChangeAPIKey As ICommand
        Get
            If _changeAPIKey Is Nothing Then
                _changeAPIKey = New RelayCommand(AddressOf OnChangeAPIKey)
            End If
            Return _changeAPIKey
        End Get
    End Property
    Private _changeAPIKey As ICommand

    Private Sub OnChangeAPIKey()
        'Show the API Key Textbox
        APIKeyVisibility = System.Windows.Visibility.Visible
        BrowserVisibility = System.Windows.Visibility.Collapsed
        ResultsVisibility = System.Windows.Visibility.Hidden
        ' Clearing the flag stops LoadURLPath from navigating until a key is confirmed again.
        HasApiKeyBeenEntered = False
    End Sub

    ''' <summary>
    ''' Shows the map, writes a new page with the current key and coordinates, and marks that a URL
    ''' is ready.
    ''' </summary>
    Private Sub LoadBrowser()
        'Hide the API Key Textbox
        APIKeyVisibility = System.Windows.Visibility.Hidden
        BrowserVisibility = System.Windows.Visibility.Visible
        ResultsVisibility = System.Windows.Visibility.Hidden

        'Create the HTML page to be loaded into the browser control
        CreateHTMLPage()

        ' Indicate the Web Browser has a URL to load.
        HasApiKeyBeenEntered = True
    End Sub

    ''' <summary>
    ''' This command undoes key edits and closes the window.
    ''' </summary>
    Public ReadOnly Property CancelApiKey As ICommand
        Get
            If _cancelApiKey Is Nothing Then
                _cancelApiKey = New RelayCommand(AddressOf OnCancelApiKey)
            End If
            Return _cancelApiKey
        End Get
    End Property
    Private _cancelApiKey As ICommand

    Private Sub OnCancelApiKey()
        ' Restores the last confirmed key, so a rejected or half-typed key never outlives the
        ' window.
        ApiKey = ApiKeySaved
        APIKeyVisibility = System.Windows.Visibility.Collapsed
        BrowserVisibility = System.Windows.Visibility.Visible

        ThisWindow.Close()
    End Sub

    ''' <summary>
    ''' Reads the stored key from the current user's registry; it returns an empty string when the
    ''' subkey or value is missing.
    ''' </summary>
    Public Shared Function GetAPIKey() As String
        ' Returns the API Key
        ' Key: HKEY_CURRENT_USER\Software\ZALDERIX - GoogleMapsAPIKey

        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.OpenSubKey("Software"), key = softwareKey.OpenSubKey("ZALDERIX")
            If key IsNot Nothing Then Return key.GetValue("GoogleMapsAPIKey", "").ToString
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' CreateSubKey opens each key, or creates it if it is missing, so saving also works on the
    ''' first run.
    ''' </summary>
    Private Sub SaveApiKey()
        ' Saves the API Key
        ' Key: HKEY_CURRENT_USER\Software\ZALDERIX - GoogleMapsAPIKey
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.CreateSubKey("Software"), key = softwareKey.CreateSubKey("ZALDERIX")
            key.SetValue("GoogleMapsAPIKey", ApiKey)
        End Using
    End Sub

    ''' <summary>
    ''' This works the same way as GetAPIKey, but for the image save folder, with an empty string as
    ''' the default.
    ''' </summary>
    Public Shared Function GetFolderLocation() As String
        ' Returns the folder location
        ' Key: HKEY_CURRENT_USER\Software\ZALDERIX - GoogleMapsFolderLocationKey
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.OpenSubKey("Software"), key = softwareKey.OpenSubKey("ZALDERIX")
            If key IsNot Nothing Then Return key.GetValue("GoogleMapsFolderLocationKey", "").ToString
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' The SaveFolder setter calls this, so every non-empty folder assignment is saved.
    ''' </summary>
    Public Shared Sub SaveFolderLocation(folder As String)
        ' Saves the folder location
        ' Key: HKEY_CURRENT_USER\Software\ZALDERIX - GoogleMapsFolderLocationKey
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.CreateSubKey("Software"), key = softwareKey.CreateSubKey("ZALDERIX")
            key.SetValue("GoogleMapsFolderLocationKey", folder)
        End Using
    End Sub

    ''' <summary>
    ''' The value defaults to "jpg" both when the subkey is missing and when the value is missing.
    ''' </summary>
    Public Shared Function GetImageFileType() As String
        ' Returns the image Type
        ' Key: HKEY_CURRENT_USER\Software\ZALDERIX - GoogleMapsImageTypeKey
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.OpenSubKey("Software"), key = softwareKey.OpenSubKey("ZALDERIX")
            If key IsNot Nothing Then Return key.GetValue("GoogleMapsImageTypeKey", "jpg").ToString
        End Using
        Return "jpg"
    End Function

    ''' <summary>
    ''' Stores the image type under the same subkey as the key and folder.
    ''' </summary>
    Public Shared Sub SaveImageFileType(imageType As String)
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Using softwareKey = reg.CreateSubKey("Software"), key = softwareKey.CreateSubKey("ZALDERIX")
            key.SetValue("GoogleMapsImageTypeKey", imageType)
        End Using
    End Sub

    ''' <summary>
    ''' Maps an image format name to a file extension. For example, "png32" gives ".png" and
    ''' "jpg-baseline" gives ".jpg".
    ''' </summary>
    Public Shared Function GetImageSuffix(imageFileType As String) As String
        Select Case imageFileType
            Case "png", "png8", "png32"
                Return ".png"
            Case "gif"
                Return ".gif"
            Case "jpg-baseline", "jpg"
                Return ".jpg"
            ' Any unknown type, including Nothing, falls back to ".png".
            Case Else
                Return ".png"
        End Select
    End Function

    ''' <summary>
    ''' Requests a small static map with the key. Only a response containing "error: (403)" counts
    ''' as a rejected key; any other text counts as accepted.
    ''' </summary>
    Public Function TestGoogleAPIKey(apiKey As String, Optional alertUserToError As Boolean = True) As Boolean
        Dim apiTestMapURL As String
        Dim server_response As String

        Try

            'Make a test of the credentials
            apiTestMapURL = GoogleMapsImage.URL & "center=40.714%2c%20-73.998&zoom=12&size=400x400&key=" & apiKey
            server_response = WRequest(apiTestMapURL, "GET", "")

            ' WRequest turns exceptions into "An error occurred: " plus the message, and for an
            ' HTTP 403 the .NET WebException message contains "error: (403)", which is what this
            ' match relies on.
            If server_response.Contains("error: (403)") Then
                If (alertUserToError) Then
                    Dim td As New TaskDialog With {
                        .WindowTitle = "Google Maps",
                        .MainInstruction = "Error verifying the provided API Key!",
                        .ContentText = "Verify the API Key is correct and valid." & Environment.NewLine &
                                       Environment.NewLine &
                                       "Server Message:" & Environment.NewLine &
                                       server_response & Environment.NewLine &
                                       Environment.NewLine &
                                       "<a HREF=""" & apiTestMapURL & """>Use this link to test the API Key.</a> A valid API Key will return a map of New York City." & Environment.NewLine &
                                       "Modify the API Key in the Address Bar. The API Key is after ""key="" in the URL.",
                        .EnableHyperlinks = True,
                        .EnableVerificationHandler = True,
                        .MainIcon = TaskDialogIcon.Warning,
                        .UseCommandLinks = True,
                        .AllowDialogCancellation = False
                    }
                    ' The callback opens a link the user clicks in the dialog with the default
                    ' handler and echoes it to the AutoCAD command line.
                    td.Callback = New TaskDialogCallback(
                        Function(atd, e, sender)
                            If e.Notification = TaskDialogNotification.HyperlinkClicked Then
                                Dim hyperlink = e.Hyperlink
                                Process.Start(hyperlink)
                                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Opened " & hyperlink & vbLf)
                            End If
                            Return False
                        End Function
                    )
                    td.Show()
                End If
                Return False
            Else
                ' The test returns True for any response without that marker, including empty text
                ' or other error messages.
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a single HTTP request and returns the body text. A non-OK status gives an empty
    ''' string, and any exception gives "An error occurred: " plus its message, so it returns a
    ''' string instead of throwing.
    ''' </summary>
    Public Function WRequest(URL As String, method As String, POSTdata As String) As String
        Dim responseData As String = ""
        Try
            Dim cookieJar As New CookieContainer
            Dim hwrequest As HttpWebRequest = TryCast(WebRequest.Create(URL), HttpWebRequest)
            hwrequest.CookieContainer = cookieJar
            hwrequest.Accept = "*/*"
            hwrequest.AllowAutoRedirect = True
            hwrequest.UserAgent = "http_requester/0.1"
            hwrequest.Timeout = 60000
            hwrequest.Method = method
            ' Only POST sends a body, which is encoded as ASCII form data; for GET, POSTdata is
            ' ignored.
            If hwrequest.Method = "POST" Then
                hwrequest.ContentType = "application/x-www-form-urlencoded"
                Dim encoding As New System.Text.ASCIIEncoding() 'Use UTF8Encoding for XML requests
                Dim postByteArray() As Byte = encoding.GetBytes(POSTdata)
                hwrequest.ContentLength = postByteArray.Length
                Dim postStream As System.IO.Stream = hwrequest.GetRequestStream()
                postStream.Write(postByteArray, 0, postByteArray.Length)
                postStream.Close()
            End If
            Dim hwresponse As HttpWebResponse = TryCast(hwrequest.GetResponse(), HttpWebResponse)
            ' The body is read only for a 200 status; for other statuses responseData stays empty.
            If hwresponse.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim responseStream As System.IO.StreamReader = New System.IO.StreamReader(hwresponse.GetResponseStream())
                responseData = responseStream.ReadToEnd()
            End If
            hwresponse.Close()
        Catch e As Exception
            responseData = "An error occurred: " & e.Message
        End Try
        Return responseData
    End Function

    Sub LoadURLPath()
        ' The Web Browser will be loaded with a URL once the API Key has been entered.
        If (HasApiKeyBeenEntered) Then
            ' Navigation needs both a confirmed key and an initialised CoreWebView2.
            ' LoadWebViewEnvironment calls this once the core is ready, and OnOKApiKey calls it
            ' after a new key is accepted.
            MapWebBrowser.CoreWebView2.Navigate(URL)
        End If

    End Sub

    ''' <summary>
    ''' The WebView2 control the window hands over; LoadWebViewEnvironment initialises it.
    ''' </summary>
    Public Property MapWebBrowser As Microsoft.Web.WebView2.Wpf.WebView2
    ''' <summary>
    ''' Creates a WebView2 environment whose user data lives in a fixed folder under the temp path,
    ''' then attaches it to MapWebBrowser. Because it is an Async Sub, callers continue before the
    ''' browser is ready.
    ''' </summary>
    Public Async Sub LoadWebViewEnvironment()
        Dim outputPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ZALDERIXTools", "TemporaryFiles", "Html")
        Dim outputFolder As New System.IO.DirectoryInfo(outputPath)

        If outputFolder.Exists = False Then
            outputFolder.Create()
        End If

        ' Refresh updates the cached directory state after a possible Create, before FullName is
        ' handed to WebView2.
        outputFolder.Refresh()

        ' Nothing for the browser folder selects the installed WebView2 runtime; the temp folder
        ' becomes the user data folder.
        Dim webView2Env = Await CoreWebView2Environment.CreateAsync(Nothing, outputFolder.FullName, Nothing)
        Await MapWebBrowser.EnsureCoreWebView2Async(webView2Env)
        ' Navigates once the core exists, which covers a key already confirmed before the browser
        ' finished starting.
        LoadURLPath()
    End Sub

End Class
