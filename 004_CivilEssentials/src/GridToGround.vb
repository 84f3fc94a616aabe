Imports System.Globalization
Imports System.Xml.Linq

''' <summary>
''' Converts a LandXML file from grid to ground coordinates: every northing and easting (points,
''' surface points, geometry start/end/centre/PI points, point lists) and every horizontal length of
''' the coordinate geometry is multiplied by the scale factor. Elevations are kept.
''' </summary>
Public Class GridToGround

    ''' <summary>Elements whose text is "northing easting [elevation]".</summary>
    Private Shared ReadOnly PointElements As String() = {"P", "CgPoint", "Start", "End", "Center", "PI"}
    ''' <summary>Attributes that hold horizontal lengths.</summary>
    Private Shared ReadOnly LengthAttributes As String() = {"length", "radius", "chord", "external", "midOrd", "tangent", "staStart"}

    ''' <summary>
    ''' Reads fromFile, scales it and writes toFile. Returns the message for the caller: how many
    ''' coordinates were scaled, or why nothing was written.
    ''' </summary>
    Public Shared Function ProcessFile(ByVal fromFile As String, ByVal toFile As String, ByVal scaleFactor As Double) As String
        If scaleFactor <= 0 Then
            Return "The scale factor must be greater than zero."
        End If
        If String.IsNullOrEmpty(toFile) Then
            Return "No to xml file provided"
        End If

        Dim doc As XDocument = XDocument.Load(fromFile)
        Dim count As Integer = 0
        For Each el As XElement In doc.Descendants()
            Dim name As String = el.Name.LocalName
            If PointElements.Contains(name) Then
                el.Value = ScaleList(el.Value, 3, scaleFactor)
                count += 1
            ElseIf name = "PntList2D" Then
                el.Value = ScaleList(el.Value, 2, scaleFactor)
                count += 1
            ElseIf name = "PntList3D" Then
                el.Value = ScaleList(el.Value, 3, scaleFactor)
                count += 1
            End If
            ' The lines, curves and spirals of a coordinate geometry, and the alignments, carry lengths
            If name = "Alignment" OrElse (el.Parent IsNot Nothing AndAlso el.Parent.Name.LocalName = "CoordGeom") Then
                For Each a As XAttribute In el.Attributes()
                    If LengthAttributes.Contains(a.Name.LocalName) Then
                        a.Value = (Double.Parse(a.Value, CultureInfo.InvariantCulture) * scaleFactor).ToString("R", CultureInfo.InvariantCulture)
                    End If
                Next
            End If
        Next
        doc.Save(toFile)
        Return count & " coordinates scaled by " & scaleFactor.ToString(CultureInfo.InvariantCulture) & " into " & toFile
    End Function

    ''' <summary>
    ''' Scales the northings and eastings of a list of numbers taken in groups of perPoint (the
    ''' first two of each group). For example "1000 2000 50" by 1.5 gives "1500 3000 50".
    ''' </summary>
    Private Shared Function ScaleList(ByVal text As String, ByVal perPoint As Integer, ByVal scaleFactor As Double) As String
        Dim parts As String() = text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ","c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length < 2 Then Return text
        For i As Integer = 0 To parts.Length - 1
            If i Mod perPoint < 2 Then
                parts(i) = (Double.Parse(parts(i), CultureInfo.InvariantCulture) * scaleFactor).ToString("R", CultureInfo.InvariantCulture)
            End If
        Next
        Return String.Join(" ", parts)
    End Function

End Class
