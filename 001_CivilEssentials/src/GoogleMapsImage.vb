Imports Autodesk.AutoCAD.Geometry
Imports System.Linq
Imports System.Net


''' <summary>
''' Downloads one 640x640 Static Maps image in its constructor and saves it to disk under a new file
''' name.
''' </summary>
Public Class GoogleMapsImage
    '' <summary>
    '' Represents the base url for the Google Maps Static Api
    '' </summary>
    Public Shared ReadOnly Property URL As String
        Get
            Return ServiceAddress & "/maps/api/staticmap?"
        End Get
    End Property

    ''' <summary>
    ''' Address of the map web services (static maps, elevation): a setting, so that a run or a test can point it at
    ''' a stand-in on its own machine.
    ''' </summary>
    Public Shared Property ServiceAddress As String = "https://maps.googleapis.com"

    '' <summary>
    '' This value is used to represent the lat/long value for the center point of the desired map image
    '' </summary>
    Public Property CenterLatitudeLongitude() As Point2d

    '' <summary>
    '' Represents the lat/long value for Top Left point of the map image.. This value is *DEPRACATED* as public
    '' and is used as an internal variable for determinign the real-world distance between points.
    '' </summary>
    Public Property TopLeftLatitudeLongitude() As Point2d

    '' <summary>
    '' Represents the zoom level of the image. Zoom Level 0 represents the maximum of the world (both horizontal and vertical)
    '' to be display on a 640x640 image. As the zoom value is increased by 1, the number
    '' of horizontal and vertical map tiles are doubled.
    '' </summary>
    Public Property Zoom() As Double

    '' <summary>
    '' The location on disk where the file is saved
    '' </summary>
    Public Property FinalFileLocation() As String

    '' <summary>
    '' The map coordinates (map coordinates and drawing coordinates are one in the same here) of the center point of the map.
    '' Utilize the CenterLatitudeLongitude Vector2 to obtain a lat/long representation
    '' </summary>
    Public Property CenterPoint() As Point3d

    '' <summary>
    '' The map coordinates (map coordinates and drawing coordinates are one and the same here) of the top right point of the map
    '' </summary>
    Public Property TopRightPoint() As Point3d

    '' <summary>
    '' The map coordinates (map coordinates and drawing coordinates are one in the same here) of the top left point of the map
    '' </summary>
    Public Property TopLeftPoint() As Point3d

    '' <summary>
    '' The map coordinates (map coordinates and drawing coordinates are one in the same here) of the bottom right point of the map
    '' </summary>
    Public Property BottomRightPoint() As Point3d

    '' <summary>
    '' The map coordinates (map coordinates and drawing coordinates are one in the same here) of the bottom left point of the map
    '' </summary>
    Public Property BottomLeftPoint() As Point3d

    '' <summary>
    '' The image type the image is derived from. This value will always be satellite as the bulk of this project is
    '' only concerned with satellite imageryy
    '' </summary>
    Public Property ImageType() As GoogleImageType

    Public Property Scale As Double

    '' <summary>
    '' Represents the accepted values for the GoogleMapStaticApi. Be sure to use the correct number as they
    '' differ from drawing tools (and are reversed)
    '' </summary>
    Public Enum GoogleImageType
        ''' <summary>
        ''' Member names are sent through ToString() as the maptype value, so they must keep this
        ''' exact lowercase spelling.
        ''' </summary>
        roadmap '0
        satellite '1
        terrain '2
        hybrid '3
    End Enum

    '' <summary>
    '' Main constructor for a GoogleImage. This is the *REQUIRED* constructor that creates the image, saves it at
    '' the specified path, and sets all the properties correctly.
    '' </summary>
    Public Sub New(cntrPt As Point2d, zoomLvl As Double, path As String, fileNameBase As String, apiKey As String, selectedFileSuffix As String, imageFileType As String)
        ' Zoom is sent rounded by ToString("0"), so a zoom of 14.7 requests level 15.
        Me.Zoom = zoomLvl
        Me.ImageType = GoogleImageType.satellite

        '' Create the request URL
        Dim args As String = String.Join("&", New String() {
        "center=" & cntrPt.ToString().Replace("(", "").Replace(")", ""),
        "zoom=" & Me.Zoom.ToString("0"),
        "size=640x640",
        "maptype=" & Me.ImageType.ToString(),
        "format=" & imageFileType,
        "key=" & apiKey
    })

        ' URL already ends in "?", so the joined arguments follow it directly. The center argument
        ' is the Point2d text with its parentheses removed, so X must hold latitude and Y
        ' longitude.
        Dim req As String = GoogleMapsImage.URL & args

        '' Generate a final file location
        Me.FinalFileLocation = IO.Path.Combine(IO.Path.GetDirectoryName(path), fileNameBase & "_" & System.Guid.NewGuid().ToString().Replace("{", "").Replace("}", "").Replace("-", "") & selectedFileSuffix)

        '' Use the WebClient object to download the file
        Using client As New WebClient()
            ' The target is fileNameBase, "_", a new Guid's 32 hex digits and selectedFileSuffix,
            ' in the directory of path: "site" and ".png" give site_<32 hex>.png, so no download
            ' overwrites an earlier one. A failed download throws out of the constructor.
            client.DownloadFile(New Uri(req), Me.FinalFileLocation)
        End Using
    End Sub

    '' <summary>
    '' Given a textual representation of a vector2 in the form of "(123.12, 456.321)", this method
    '' will return a proper vector2 to be utilized in mathematical functions
    '' </summary>
    Public Shared Function GetLatLongPoint(latLongString As String) As Point2d
        ' A string such as "(123.12, 456.321)" splits into "123.12" and " 456.321"; with fewer
        ' than two parts, sp(1) throws IndexOutOfRangeException.
        Dim sp = latLongString.Replace("(", "").Replace(")", "").Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
        Return New Point2d(sp(0).ToDouble(), sp(1).ToDouble())
    End Function
End Class
