' Wraps one Civil 3D COGO point, found by its drawing handle, so callers can read and write its
' position as X, Y and Z, along with its description and rotation. A point is bound in one of two
' ways. From a stored XML node, the handle is resolved through the active document, and the link
' is flagged broken when the handle is missing or names another kind of entity. From a live point,
' its handle and elevation method are written into a new XML node. The elevation method chosen at
' construction decides whether Z maps to the point's elevation or to its raw description, and
' every accessor falls back to a default or does nothing while no point is bound.
Imports CivilEssentials
Imports Autodesk.AutoCAD.DatabaseServices
Imports JaldeTia.SharedCOMObjects
Imports Autodesk.AECC.Interop.Land

Namespace Global.JaldeTia
Friend Class AeccCogo_XYZ

    ''' <summary>
    ''' Creates a new Cogo Point from XML
    ''' </summary>
    ''' <param name="XMLInfo">The New Cogo point information (handle, elevation method)</param>
    ''' <remarks></remarks>
    Sub New(XMLInfo As Xml.XmlNode)
        _IsRelationshipBrokenReason = ""

        ' XMLInfo should be in the form:
        '   <AECCCOGOXYZ>
        '       <HANDLE>1234</HANDLE>
        '       <ELEVATION_METHOD>ELEV | RAW_DESC</ELEVATION_METHOD>
        '   </AECCCOGOXYZ>

        XMLDefinition = XMLInfo

        '******** Confirm the definition is still complete and unchanged (a cogo point)
        Dim Attribute As Xml.XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = Attribute.InnerText

        Attribute = XMLDefinition.SelectSingleNode("HANDLE")
        Dim sHandle As String = Attribute.InnerText
        Handle = Attribute.InnerText

        Dim AeccAcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim ReferenceItem As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        ' HandleToObject throws when the handle no longer names an object in the active document.
        ' That case records a reason and leaves CogoPoint unset, so the accessors below return
        ' their defaults.
        Try
            ReferenceItem = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.AcadDocument).HandleToObject(sHandle)
        Catch
            'Item no longer exists 
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
        End Try

        If Not ReferenceItem Is Nothing Then
            ' The object name is compared with exact letter case here, and only a COGO point is
            ' bound. Anything else leaves CogoPoint as Nothing and marks the link broken.
            If ReferenceItem.ObjectName = "AeccDbCogoPoint" Then
                CogoPoint = CType(ReferenceItem, AeccPoint)
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Entity is not a AeccDbCogoPoint (" & Handle & ")"
                Exit Sub '!!!!! Not a Cogo Point
            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates a new Cogo Point
    ''' </summary>
    ''' <param name="NewCogoPoint">The Cogo point instance </param>
    ''' <param name="NewElevationMethod">The Cogo point elevation is its elevation (ELEV) or its raw description (RAW_DESC)</param>
    ''' <remarks></remarks>
    Sub New(NewCogoPoint As Autodesk.AECC.Interop.Land.AeccPoint, NewElevationMethod As String)
        _IsRelationshipBrokenReason = ""

        ' Relationship will store 
        '   <AECCCOGOXYZ>
        '       <HANDLE>1234</HANDLE>
        '       <ELEVATION_METHOD>ELEV | RAW_DESC</ELEVATION_METHOD>
        '   </AECCCOGOXYZ>

        CogoPoint = NewCogoPoint

        Elevation_Method = NewElevationMethod

        ' CreateXMLDefinition reads CogoPoint and Elevation_Method, so both must be set before
        ' this call.
        CreateXMLDefinition()

        ' Handle is read back from the new node, so it matches the point's handle, or is empty
        ' when NewCogoPoint is Nothing.
        Dim Attribute As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = Attribute.InnerText
        ' Only this constructor sets the dirty flag; an object rebuilt from XML reports IsDirty as
        ' False.
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Builds an AECCCOGOXYZ element with HANDLE and ELEVATION_METHOD children, the shape the XML
    ''' constructor reads back. The handle text is empty when no point is bound.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XDocument As Xml.XmlDocument = New Xml.XmlDocument()
        Dim XHandle As Xml.XmlElement = XDocument.CreateElement("HANDLE")
        Dim XAttribute As Xml.XmlElement = XDocument.CreateElement("ELEVATION_METHOD")
        If Not CogoPoint Is Nothing Then
            XHandle.InnerText = CogoPoint.Handle
        Else
            XHandle.InnerText = ""
        End If
        XAttribute.InnerText = Elevation_Method
        XMLDefinition = XDocument.CreateElement("AECCCOGOXYZ")
        XMLDefinition.AppendChild(XHandle)
        XMLDefinition.AppendChild(XAttribute)
    End Sub
#Region "Properties"
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String

    Private XMLDefinition As Xml.XmlNode

    Private Elevation_Method As String

    Private Handle As String
    Private CogoPoint As Autodesk.AECC.Interop.Land.AeccPoint

#End Region

#Region "Public Properties and Functions"
    Private _IsDirty As Boolean
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public Property X As Double
        Get
            If Not CogoPoint Is Nothing Then Return CogoPoint.Easting
            Return 0.0
        End Get
        Set(value As Double)
            If Not CogoPoint Is Nothing Then
                CogoPoint.Easting = value
            End If
        End Set
    End Property
    Public Property Y As Double
        Get
            If Not CogoPoint Is Nothing Then Return CogoPoint.Northing
            Return 0.0
        End Get
        Set(value As Double)
            If Not CogoPoint Is Nothing Then
                CogoPoint.Northing = value
            End If
        End Set
    End Property
    Public Property Z As Double
        Get
            ' The method is checked before the point, so an unknown method throws here even when
            ' no point is bound.
            Select Case Elevation_Method.ToUpper
                Case "ELEV"
                    If Not CogoPoint Is Nothing Then Return CogoPoint.Elevation
                    Return 0.0
                Case "RAW_DESC"
                    ' In RAW_DESC mode the raw description string is converted to Double on
                    ' return, so it has to hold numeric text.
                    If Not CogoPoint Is Nothing Then Return CogoPoint.RawDescription
                    Return 0.0
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            ' The setter checks for a point first, so with no point bound even an unknown method
            ' is ignored without an error.
            If Not CogoPoint Is Nothing Then
                Select Case Elevation_Method.ToUpper
                    Case "ELEV"
                        CogoPoint.Elevation = value
                    Case "RAW_DESC"
                        ' The value is rounded, then written as text with the same number of
                        ' decimals and a leading zero. If ElevationPrecision were 2, 0.5 would be
                        ' stored as "0.50" and 12.3467 as "12.35".
                        value = Math.Round(value, CEUtil.ElevationPrecision)
                        CogoPoint.RawDescription = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True, TriState.UseDefault, TriState.UseDefault)
                    Case Else
                        Throw New ArgumentException("Invalid XML Definition")
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the same raw description that Z uses in RAW_DESC mode, so in that mode
    ''' setting one changes the other.
    ''' </summary>
    Public Property Text As String
        Get
            If Not CogoPoint Is Nothing Then Return CogoPoint.RawDescription
            Return ""
        End Get
        Set(value As String)
            If Not CogoPoint Is Nothing Then
                CogoPoint.RawDescription = value
            End If
        End Set
    End Property
    Public Property Angle As Double
        Get
            If Not CogoPoint Is Nothing Then Return CogoPoint.Rotation
            Return 0.0
        End Get
        Set(value As Double)
            If Not CogoPoint Is Nothing Then
                CogoPoint.Rotation = value
            End If
        End Set
    End Property
    Public ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    '********************************** Same Functions As Abstract **********************************
    Public ReadOnly Property Key As String
        Get
            ' Joins handle and method, so handle 1A2F with ELEV gives "1A2F-ELEV". The same point
            ' wrapped once with each method yields two different keys.
            Return Handle & "-" & Elevation_Method
        End Get
    End Property
    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Builds an indented multi-line block listing the point number, any broken reason, the method
    ''' and the handle. The last line has no trailing line break.
    ''' </summary>
    Public Function ToDescription(Indent As Integer) As String
        Dim Results As String = ""
        Dim istr As String = Spaces(Indent)
        Dim ExtraSpace As String = Spaces(Indent + 4)

        Results &= istr & "AeccCogo Point #: "
        If Not CogoPoint Is Nothing Then Results &= CogoPoint.Number.ToString & vbCrLf Else Results &= vbCrLf

        If _IsRelationshipBroken Then
            Results &= istr & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        Results &= istr & "Elevation Method: " & Elevation_Method & vbCrLf
        Results &= istr & "Point Handle: " & Handle

        Return Results
    End Function
    Public Overrides Function ToString() As String
        If Not CogoPoint Is Nothing Then
            ' Gives text such as "AeccCogo::15::Attribute::ELEV", using the COGO point number
            ' rather than the handle.
            Return "AeccCogo::" & CogoPoint.Number.ToString & "::Attribute::" & Elevation_Method
        End If
        Return "AeccCogo::NOTHING"
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty buffer, when no point is bound, so callers must test the
    ''' result.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        If CogoPoint IsNot Nothing Then
            Dim Results As New ResultBuffer
            Call AddIntegerToResult(Results, "Cogo Point Number", CogoPoint.Number)
            Call AddStringToResult(Results, "Elevation Method", Elevation_Method)
            Return Results
        End If
        Return Nothing
    End Function
    Public Sub Delete()
        If Not CogoPoint Is Nothing Then
            ' Removes the point from the drawing; this object still holds the same handle,
            ' reference and XML afterwards.
            CogoPoint.Delete()
        End If
    End Sub

#End Region
End Class
End Namespace
