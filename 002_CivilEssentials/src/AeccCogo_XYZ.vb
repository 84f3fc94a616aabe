' Wraps a Civil 3D COGO point as a source of X, Y, Z, text and angle for a relationship, and saves
' the link as a small XML node holding the point's handle and an elevation method. One constructor
' rebuilds the link from saved XML by resolving the handle in the active drawing. The other starts
' from a live point, builds the XML first and reads the handle back from it. The properties read
' and write through the resolved point and fall back to zero or an empty string when resolution
' failed, while IsBroken and the accumulated reason record why. Z is the one property whose source
' depends on the elevation method.
Imports System.Xml
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Interop
Friend Class AeccCogo_XYZ

    ''' <summary>
    ''' Set when the handle cannot be resolved or resolves to another entity type, and never cleared
    ''' afterwards.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Each failure appends a message prefixed with " || ", so several causes read as one string in
    ''' ToDescription.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""

    Private _IsDirty As Boolean

    Private XMLDefinition As XmlNode

    ''' <summary>
    ''' Expected to be "ELEV" or "RAW_DESC" in any letter case; Z throws for anything else.
    ''' </summary>
    Private Elevation_Method As String
    Private Handle As String
    Private CogoPoint As Autodesk.AECC.Interop.Land.AeccPoint

    Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        ' If the ELEVATION_METHOD or HANDLE child is missing, SelectSingleNode returns Nothing and
        ' the InnerText read throws, so the XML must hold both.
        Dim ElevationNode As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = ElevationNode.InnerText

        Dim HandleNode As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim TheHandle As String = HandleNode.InnerText

        Handle = HandleNode.InnerText
        Dim AcadApp As AcadApplication = ceApp.AcadCOMApp
        Dim AcadDoc As AcadDocument = AcadApp.ActiveDocument

        Dim TheHandleEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing

        ' HandleToObject throws for a handle absent from the drawing; the link is then marked
        ' broken and TheHandleEntity stays Nothing, so the type check below is skipped.
        Try
            TheHandleEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(TheHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
        End Try

        If Not TheHandleEntity Is Nothing Then
            ' The object name must match exactly; any other entity leaves CogoPoint Nothing, so
            ' every property returns its default.
            If TheHandleEntity.ObjectName = "AeccDbCogoPoint" Then
                CogoPoint = TheHandleEntity
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AeccDbCogoPoint (" & Handle & ")"
            End If
        End If
    End Sub

    Sub New(ByVal NewCogoPoint As Land.AeccPoint, ByVal NewElevationMethod As String)
        CogoPoint = NewCogoPoint
        Elevation_Method = NewElevationMethod
        ' The XML must be built before the handle is read back from its HANDLE node, which keeps
        ' Handle and the stored text identical.
        Call CreateXMLDefinition()

        Dim HandleNode As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = HandleNode.InnerText
        _IsDirty = True
    End Sub

    Private Sub CreateXMLDefinition()
        '<AECCCOGOXYZ>
        '    <HANDLE>226</HANDLE>
        '    <ELEVATION_METHOD>ELEV</ELEVATION_METHOD>
        '</AECCCOGOXYZ>

        Dim XmlDoc As New XmlDocument

        Dim ReferenceHandleNode As XmlElement = XmlDoc.CreateElement("HANDLE")
        Dim ElevationMethodNode As XmlElement = XmlDoc.CreateElement("ELEVATION_METHOD")
        If Not CogoPoint Is Nothing Then
            ReferenceHandleNode.InnerText = CogoPoint.Handle
        Else
            ReferenceHandleNode.InnerText = ""
        End If
        ElevationMethodNode.InnerText = Elevation_Method

        ' The root is created by a fresh XmlDocument but not appended to it, so it stands alone
        ' with that document as its owner.
        XMLDefinition = XmlDoc.CreateElement("AECCCOGOXYZ")
        XMLDefinition.AppendChild(ReferenceHandleNode)
        XMLDefinition.AppendChild(ElevationMethodNode)

    End Sub

    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    Public Property X As Double
        Get
            If Not CogoPoint Is Nothing Then
                Return CogoPoint.Easting
            Else
                Return 0.0
            End If
        End Get
        Set(value As Double)
            If Not CogoPoint Is Nothing Then
                CogoPoint.Easting = value
            End If
        End Set
    End Property

    Public Property Y As Double
        Get
            If Not CogoPoint Is Nothing Then
                Return CogoPoint.Northing
            Else
                Return 0.0
            End If
        End Get
        Set(value As Double)
            If Not CogoPoint Is Nothing Then
                CogoPoint.Northing = value
            End If
        End Set
    End Property

    Public Property Z As Double
        Get

            ' The method is checked before the point, so an unknown method throws even when no
            ' point is resolved.
            Select Case Elevation_Method.ToUpper

                Case "ELEV"
                    If Not CogoPoint Is Nothing Then
                        Return CogoPoint.Elevation
                    Else
                        Return 0.0
                    End If

                Case "RAW_DESC"
                    If Not CogoPoint Is Nothing Then
                        ' CDbl parses the raw description using the current culture; a description
                        ' that is not a number throws here.
                        Return CDbl(CogoPoint.RawDescription)
                    Else
                        Return 0.0
                    End If

                Case Else
                    Throw New System.ArgumentException("Invalid XML Definition")

            End Select

        End Get
        Set(value As Double)

            ' With no point the setter returns at once, so an unknown method is only reported when
            ' a point exists.
            If CogoPoint Is Nothing Then Exit Property

            Select Case Elevation_Method.ToUpper

                Case "ELEV"
                    CogoPoint.Elevation = value

                Case "RAW_DESC"
                    ' Rounding and then formatting with a leading digit keeps the description
                    ' readable by the getter; with a precision of 2, 12.3456 becomes "12.35" and
                    ' 0.5 becomes "0.50".
                    value = Math.Round(value, CEUtil.ElevationPrecision)
                    CogoPoint.RawDescription = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True)

                Case Else
                    Throw New System.ArgumentException("Invalid XML Definition")

            End Select

        End Set
    End Property

    Public Property Text As String
        Get
            If Not CogoPoint Is Nothing Then
                Return CogoPoint.RawDescription
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            If Not CogoPoint Is Nothing Then
                CogoPoint.RawDescription = value
            End If
        End Set
    End Property

    Public Property Angle As Double
        Get
            If Not CogoPoint Is Nothing Then
                Return CogoPoint.Rotation
            Else
                Return 0.0
            End If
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

    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    Public ReadOnly Property Key As String
        Get
            ' Combines handle and method, for example "226-ELEV", so the same point used with both
            ' methods gives two distinct keys.
            Return Handle & "-" & Elevation_Method
        End Get
    End Property

    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property

    Function ToDescription(Indent As Integer) As String
        Dim ReturnData As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NextIndent As Integer = Indent + 4

        ReturnData = ReturnData & Spaces & "AeccCogo Point #: "
        If Not CogoPoint Is Nothing Then
            ReturnData = ReturnData & CogoPoint.Number.ToString & vbCrLf
        Else
            ReturnData = ReturnData & vbCrLf
        End If
        If _IsRelationshipBroken = True Then
            ReturnData = ReturnData & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        ReturnData = ReturnData & Spaces & "Elevation Method: " & Elevation_Method & vbCrLf
        ReturnData = ReturnData & Spaces & "Point Handle: " & Handle

        Return ReturnData
    End Function

    Overrides Function ToString() As String
        If Not CogoPoint Is Nothing Then
            Return "AeccCogo::" & CogoPoint.Number.ToString & "::Attribute::" & Elevation_Method
        Else
            Return "AeccCogo::NOTHING"
        End If
    End Function

    Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Callers get Nothing rather than an empty buffer when no point is resolved, and must
        ' allow for that.
        If CogoPoint Is Nothing Then Return Nothing

        Dim ReturnList As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddIntegerToResult(ReturnList, "Cogo Point Number", CogoPoint.Number)
        ceResultBuffer.AddStringToResult(ReturnList, "Elevation Method", Elevation_Method)

        Return ReturnList

    End Function

    Sub Delete()
        If Not CogoPoint Is Nothing Then
            ' Erases the point from the drawing; this object still holds the reference and the
            ' handle afterwards.
            CogoPoint.Delete()
        End If
    End Sub

End Class
