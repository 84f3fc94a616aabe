' Holds one pipe's invert label data and turns it into text. Setting Angle, in radians, fills
' DirectionWhole with a formatted bearing and Direction with a compass abbreviation.
' FillLabelString then combines Invert, Direction, suffix and pipe size according to an
' InvertLabelInformation and stores the result in LabelString, so Angle and Invert must be set
' before it is called.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Public Class PipeInvertLabel
    Public Property Radius As Double
    Public Property Invert As Double
    Public Property StationAtManhole As Double
    Public Property LabelString As String

    Public ReadOnly Property Direction As String
        Get
            Return _direction
        End Get
    End Property
    Private _direction As String
    Private _angle As Double
    Private _directionWhole As String
    Public Property Angle As Double
        Get
            Return _angle
        End Get
        Set(value As Double)
            _angle = value
            _directionWhole = CEUtil.FormatDirection(_angle, AeccAngleUnitType.aeccAngleUnitDegree, 6, AeccRoundingType.aeccRoundingNormal, AeccFormatType.aeccFormatDecimalDegreeMinuteSecond, AeccDirectionType.aeccDirectionShortNameSpaced, AeccCapitalizationType.aeccCapitalizationUpperCase, AeccSignType.aeccSignAlways, AeccMeasurementType.aeccMeasurementBearings, AeccBearingQuadrantType.aeccBearingQuadrantNorthEast)
            ' This two-letter value, taken from the first and last characters of the bearing, is
            ' kept only when the degree value below falls in none of the ranges.
            _direction = DirectionWhole(0) & DirectionWhole(DirectionWhole.Length - 1)

            ' The angle is turned by 180 degrees and the ranges below are named for the opposite
            ' side, so the net result names the heading of Angle itself: 0 gives 180 and E, 45
            ' degrees gives 225 and NE, and 90 gives 270 and N.
            Dim ang As Double = _angle * 180 / Math.PI
            If ang < 180 Then
                ang = ang + 180
            Else
                ang = ang - 180
            End If

            If ang >= 22.5 And ang < 67.5 Then _direction = "SW"
            If ang >= 67.5 And ang < 112.5 Then _direction = "S"
            If ang >= 112.5 And ang < 157.5 Then _direction = "SE"
            If ang >= 157.5 And ang < 202.5 Then _direction = "E"
            If ang >= 202.5 And ang < 247.5 Then _direction = "NE"
            If ang >= 247.5 And ang < 292.5 Then _direction = "N"
            If ang >= 292.5 And ang < 337.5 Then _direction = "NW"
            If ang >= 337.5 And ang <= 360 Then _direction = "W"
            If ang >= 0 And ang < 22.5 Then _direction = "W"

        End Set
    End Property

    Public ReadOnly Property DirectionWhole As String
        Get
            Return _directionWhole
        End Get
    End Property
    Public Property StartPoint As Point3d
    Public Property EndPoint As Point3d
    Public Property StartPointInvert As Point3d
    Public Property EndPointInvert As Point3d

    Public Sub FillLabelString(InvertLabelInfo As InvertLabelInformation)
        Dim elements As New List(Of String)
        Dim stringDirection As String = ""
        stringDirection = Direction
        If InvertLabelInfo.UsePipeDirectionAsSuffix And String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            ' With Invert 101.234, Direction N and no suffix, this gives 101.23N when the suffix
            ' flag is set, or N101.23 without it; a non-empty SuffixText always goes just before
            ' the number.
            elements.Add(Math.Round(Invert, 2).ToString("0.00") & stringDirection)
        ElseIf InvertLabelInfo.UsePipeDirectionAsSuffix And Not String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            elements.Add(InvertLabelInfo.SuffixText & Math.Round(Invert, 2).ToString("0.00") & stringDirection)
        ElseIf Not InvertLabelInfo.UsePipeDirectionAsSuffix And String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            elements.Add(stringDirection & Math.Round(Invert, 2).ToString("0.00"))
        ElseIf Not InvertLabelInfo.UsePipeDirectionAsSuffix And Not String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            elements.Add(stringDirection & InvertLabelInfo.SuffixText & Math.Round(Invert, 2).ToString("0.00"))
        End If

        If InvertLabelInfo.UseIncludePipeSize Then
            ' Radius is taken in drawing units: metres become millimetres, so 0.15 gives 300mm,
            ' and feet become inches, so 0.5 gives 12 followed by a double quote.
            If CivilApplication.ActiveDocument.IsMetricDrawing Then
                elements.Add(Math.Round(Radius * 2 * 1000, 0).ToString() & "mm")
            Else
                elements.Add(Math.Round(Radius * 2 * 12, 0).ToString() & Chr(34))
            End If
        End If
        If InvertLabelInfo.IncludeSpaces Then
            LabelString = String.Join(" ", elements)
        Else
            LabelString = String.Join("", elements)
        End If

    End Sub
End Class
