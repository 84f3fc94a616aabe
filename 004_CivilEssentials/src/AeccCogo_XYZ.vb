' Wraps a Civil 3D COGO point as an XYZ target. X and Y map to the point's easting and northing. Z
' comes from either its elevation or the number held in its raw description, depending on the
' elevation method. An instance is built either from a stored XML node, whose HANDLE is resolved
' to a drawing object, or from a live point and method, which generates the node and marks the
' instance dirty. Resolution failures set a broken flag and add to a reason string instead of
' throwing, and the accessors then fall back to 0 or an empty string.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports System.Xml

Class AeccCogo_XYZ
    ''' <summary>
    ''' Set by either resolution failure in the XML constructor; the reason string below gathers one
    ''' " || "-prefixed entry per failure.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private Elevation_Method As String
    Private Handle As String
    Private CogoPoint As AeccPoint
    Private _IsDirty As Boolean

    ''' <summary>
    ''' Both HANDLE and ELEVATION_METHOD children must be present, since InnerText is read from each
    ''' without a null check.
    ''' </summary>
    Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        Dim elemElevationMethod As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = elemElevationMethod.InnerText

        Dim elemHandle As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim sHandle As String = elemHandle.InnerText
        Handle = elemHandle.InnerText

        Dim Doc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        Dim theObject As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        Try
            ' HandleToObject throws when the handle names nothing in the drawing; theObject then
            ' stays Nothing and the type check below is skipped.
            theObject = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(sHandle)
        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
        End Try

        If Not (theObject Is Nothing) Then
            ' Under Option Compare Text this name match ignores case.
            If theObject.ObjectName = "AeccDbCogoPoint" Then
                CogoPoint = theObject
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AeccDbCogoPoint (" & Handle & ")"
            End If
        End If

    End Sub

    ''' <summary>
    ''' The handle is read back out of the generated XML rather than from the point, so Handle and
    ''' the stored node agree; with a Nothing point both are empty.
    ''' </summary>
    Sub New(ByVal NewCogoPoint As AeccPoint, ByVal NewElevationMethod As String)
        CogoPoint = NewCogoPoint
        Elevation_Method = NewElevationMethod
        CreateXMLDefinition()
        Dim elemHandle As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = elemHandle.InnerText
        ' Only the live constructor sets this flag; instances loaded from XML report IsDirty as
        ' False.
        _IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds the HANDLE and ELEVATION_METHOD children that the XML constructor reads, under an
    ''' AECCCOGOXYZ element owned by a new XmlDocument but not appended to it.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim doc As XmlDocument = New XmlDocument()
        Dim elemHandle As XmlElement = doc.CreateElement("HANDLE")
        Dim elemElevationMethod As XmlElement = doc.CreateElement("ELEVATION_METHOD")

        If Not (CogoPoint Is Nothing) Then
            elemHandle.InnerText = CogoPoint.Handle
        Else
            elemHandle.InnerText = ""
        End If
        elemElevationMethod.InnerText = Elevation_Method

        XMLDefinition = doc.CreateElement("AECCCOGOXYZ")
        XMLDefinition.AppendChild(elemHandle)
        XMLDefinition.AppendChild(elemElevationMethod)

    End Sub

    Public ReadOnly Property IsDirty As Boolean
        Get
            IsDirty = _IsDirty
        End Get
    End Property

    Public Property X As Double
        Get
            If Not (CogoPoint Is Nothing) Then
                X = CogoPoint.Easting
            Else
                X = 0.0
            End If

        End Get
        Set(value As Double)
            If Not (CogoPoint Is Nothing) Then
                CogoPoint.Easting = value
            End If
        End Set
    End Property

    Public Property Y As Double
        Get
            If Not (CogoPoint Is Nothing) Then
                Y = CogoPoint.Northing
            Else
                Y = 0.0
            End If
        End Get
        Set(value As Double)
            If Not (CogoPoint Is Nothing) Then
                CogoPoint.Northing = value
            End If
        End Set
    End Property

    Public Property Z As Double
        Get
            ' ToUpper makes the method match case-insensitive, so "elev" also works. An unknown
            ' method throws here even when no point is attached.
            Select Case Elevation_Method.ToUpper
                Case "ELEV"
                    If Not (CogoPoint Is Nothing) Then
                        Z = CogoPoint.Elevation
                    Else
                        Z = 0.0
                    End If
                Case "RAW_DESC"
                    If Not (CogoPoint Is Nothing) Then
                        ' The raw description text is converted to Double on assignment, so in
                        ' this mode it must hold a number such as "102.35".
                        Z = CogoPoint.RawDescription
                    Else
                        Z = 0.0
                    End If
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            ' With no point attached the setter does nothing, so an unknown method only throws
            ' when a point is present.
            If Not (CogoPoint Is Nothing) Then
                Select Case Elevation_Method.ToUpper
                    Case "ELEV"
                        CogoPoint.Elevation = value
                    Case "RAW_DESC"
                        ' Math.Round rounds halves to even by default: with precision 2, 0.456
                        ' becomes 0.46 and 0.125 becomes 0.12. TriState.True then keeps the
                        ' leading zero, giving "0.46" rather than ".46".
                        value = Math.Round(value, CEUtil.ElevationPrecision)

                        CogoPoint.RawDescription = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True)
                    Case Else
                        Throw New ArgumentException("Invalid XML Definition")
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same raw description that Z uses under RAW_DESC, so in that mode
    ''' setting Text also changes Z.
    ''' </summary>
    Public Property Text As String
        Get
            If Not (CogoPoint Is Nothing) Then
                Text = CogoPoint.RawDescription
            Else
                Text = ""
            End If
        End Get
        Set(ByVal Value As String)
            If Not (CogoPoint Is Nothing) Then
                CogoPoint.RawDescription = Value
            End If
        End Set
    End Property

    Public Property Angle As Double
        Get
            ' Passes the point's rotation straight through, with no unit conversion.
            If Not (CogoPoint Is Nothing) Then
                Angle = CogoPoint.Rotation
            Else
                Angle = 0.0
            End If
        End Get
        Set(value As Double)
            If Not (CogoPoint Is Nothing) Then
                CogoPoint.Rotation = value
            End If

        End Set
    End Property

    Public ReadOnly Property IsBroken As Boolean
        Get
            IsBroken = _IsRelationshipBroken
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property

    Public ReadOnly Property Key() As String
        Get
            ' Combines handle and method, for example "2F0-ELEV", so one point used with both
            ' methods yields two distinct keys.
            Key = Handle & "-" & Elevation_Method
        End Get
    End Property

    Public ReadOnly Property ItemHandle() As String
        Get
            ItemHandle = Handle
        End Get
    End Property

    ''' <summary>
    ''' Builds an indented summary of point number, broken reason if any, elevation method and
    ''' handle, joined by CRLF with no trailing break.
    ''' </summary>
    Function ToDescription(ByVal Indent As Integer) As String
        Dim Desc As String = ""
        Dim SpaceString As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Indent4 As Integer = Indent + 4
        Desc = Desc & SpaceString & "AeccCogo Point #: "
        If Not (CogoPoint Is Nothing) Then
            Desc = Desc & CogoPoint.Number.ToString & vbCrLf
        Else
            Desc = Desc & vbCrLf
        End If

        If _IsRelationshipBroken Then
            Desc = Desc & SpaceString & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        Desc = Desc & SpaceString & "Elevation Method: " & Elevation_Method & vbCrLf
        Desc = Desc & SpaceString & "Point Handle: " & Handle
        ToDescription = Desc
    End Function

    Public Overrides Function ToString() As String
        If Not (CogoPoint Is Nothing) Then
            ' Example result: "AeccCogo::15::Attribute::ELEV".
            ToString = "AeccCogo::" & CogoPoint.Number.ToString & "::Attribute::" & Elevation_Method
        Else
            ToString = "AeccCogo::NOTHING"
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no point is attached, so callers must check before using the buffer.
    ''' </summary>
    Function ToList() As ResultBuffer
        If Not (CogoPoint Is Nothing) Then
            Dim TheList As New ResultBuffer()
            ceResultBuffer.AddIntegerToResult(TheList, "Cogo Point Number", CogoPoint.Number)
            ceResultBuffer.AddStringToResult(TheList, "Elevation Method", Elevation_Method)
            ToList = TheList
        Else
            ToList = Nothing
        End If
    End Function

    ''' <summary>
    ''' Erases the COGO point from the drawing, not just this wrapper; does nothing when the point
    ''' never resolved.
    ''' </summary>
    Sub Delete()
        If Not (CogoPoint Is Nothing) Then
            CogoPoint.Delete()
        End If
    End Sub

End Class
