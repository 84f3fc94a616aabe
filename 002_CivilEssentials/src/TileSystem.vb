Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The map tiles' world space: at zoom 0 the whole Mercator map is 256 x 256 world units, X growing east from
''' longitude -180 and Y growing south from the top edge; each zoom level doubles the pixels per unit.
''' </summary>
Public Module TileSystem
    <System.Runtime.CompilerServices.Extension>
    Public Function WorldCoordToPixelXY(worldCoord As Point2d, zoom As Integer) As Point2d
        Dim scale As Double = Math.Pow(2, zoom)
        Return New Point2d(worldCoord.X * scale, worldCoord.Y * scale)
    End Function

    ''' <summary>
    ''' Latitude in X and longitude in Y, in degrees, of a pixel position at the given zoom.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function PixelXYToLatLong(pixelXY As Point2d, zoom As Integer) As Point2d
        Dim mapSize As Double = 256 * Math.Pow(2, zoom)
        Dim x As Double = pixelXY.X / mapSize - 0.5
        Dim y As Double = 0.5 - pixelXY.Y / mapSize
        Dim latitude As Double = 90 - 360 * Math.Atan(Math.Exp(-y * 2 * Math.PI)) / Math.PI
        Return New Point2d(latitude, 360 * x)
    End Function
End Module
