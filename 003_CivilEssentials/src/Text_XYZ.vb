' Links one single-line text entity to an elevation, read either from its insertion point Z or by
' parsing its text as a number. An instance comes either from a saved TEXTXYZ node, whose handle
' is resolved to an AcDbText entity, or from a live text entity plus a method. In the second case
' CreateXMLDefinition builds the node and the instance starts dirty. X and Y moves depend on
' alignment: left-aligned text is repositioned through its insertion point, and other text by
' moving the whole entity relative to its alignment point. An unresolved handle or a wrong entity
' type marks the link broken.
Imports Autodesk.AutoCAD.DatabaseServices

Class Text_XYZ
    ''' <summary>
    ''' Set when the handle cannot be resolved to a text entity; the reason string accumulates " ||
    ''' " segments.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As Xml.XmlNode
    ''' <summary>
    ''' Loads a link from a saved node; ELEVATION_METHOD and HANDLE must both be present. The method
    ''' is stored as written, not upper-cased, so Key keeps the XML's casing while Z compares it
    ''' case-insensitively.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo

        Dim XMLElevMethod As Xml.XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = XMLElevMethod.InnerText

        Dim XMLItemHandle As Xml.XmlNode, ItemHandle As String

        XMLItemHandle = XMLDefinition.SelectSingleNode("HANDLE")
        ItemHandle = XMLItemHandle.InnerText
        Handle = XMLItemHandle.InnerText

        With ceApp.AcadCOMApp.activedocument
            Dim Ent As Autodesk.AutoCAD.Interop.Common.AcadEntity

            ' The handle is resolved through the AeccCOMApp active document. A handle with no
            ' entity throws, which is recorded as a break and ends the constructor with TextEntity
            ' still Nothing.
            Try
                Ent = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(ItemHandle)
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
                Exit Sub
            End Try

            ' Only AcDbText qualifies, so multiline text and every other entity type are marked
            ' broken.
            If Ent.ObjectName = "AcDbText" Then
                TextEntity = CType(Ent, Autodesk.AutoCAD.Interop.Common.AcadText)
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Entity is not a AcDbText (" & Handle & ")"
            End If

        End With
    End Sub
    ''' <summary>
    ''' Accepts only "TEXT" or "Z" in any casing and stores it upper-cased: "text" becomes "TEXT",
    ''' while "Attribute" throws ArgumentException before anything is set.
    ''' </summary>
    Public Sub New(ByVal TextItem As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewElevationMethod As String)
        If NewElevationMethod.ToUpper <> "TEXT" And NewElevationMethod.ToUpper <> "Z" Then
            Throw New ArgumentException("Invalid Elevation Method")
        End If
        TextEntity = TextItem
        Elevation_Method = NewElevationMethod.ToUpper
        CreateXMLDefinition()

        ' Handle is read back from the new node so it matches what CreateXMLDefinition wrote;
        ' _IsDirty is True only for links created this way.
        Dim XMLItemHandle As Xml.XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = XMLItemHandle.InnerText

        _IsDirty = True

    End Sub
    ''' <summary>
    ''' Builds a TEXTXYZ element holding HANDLE and ELEVATION_METHOD in a new standalone
    ''' XmlDocument; TextEntity and Elevation_Method must be set before the call.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New System.Xml.XmlDocument

        Dim NewHandle As Xml.XmlElement = XMLDoc.CreateElement("HANDLE")
        Dim NewElevation_Method As Xml.XmlElement = XMLDoc.CreateElement("ELEVATION_METHOD")

        NewHandle.InnerText = TextEntity.Handle
        NewElevation_Method.InnerText = Elevation_Method

        XMLDefinition = XMLDoc.CreateElement("TEXTXYZ")

        XMLDefinition.AppendChild(NewHandle)
        XMLDefinition.AppendChild(NewElevation_Method)
    End Sub

    Private _IsDirty As Boolean
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    Public Property X() As Double
        Get
            Return TextEntity.InsertionPoint(0)
        End Get
        Set(ByVal value As Double)
            ' Any alignment other than left, whose value is 0, takes this branch. The whole entity
            ' is moved by the offset from its alignment point to a point with the new X and the
            ' same Y and Z.
            If TextEntity.Alignment Then
                Dim NewLocation(2) As Double
                NewLocation(0) = value
                NewLocation(1) = TextEntity.TextAlignmentPoint(1)
                NewLocation(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, NewLocation)
            Else
                Dim NewInsertion() As Double = TextEntity.InsertionPoint
                NewInsertion(0) = value
                TextEntity.InsertionPoint = NewInsertion
            End If
        End Set
    End Property
    Public Property Y() As Double
        Get
            Return TextEntity.InsertionPoint(1)
        End Get
        Set(ByVal value As Double)
            ' Same rule as X, changing only the Y coordinate.
            If TextEntity.Alignment Then
                Dim NewLocation(2) As Double
                NewLocation(0) = TextEntity.TextAlignmentPoint(0)
                NewLocation(1) = value
                NewLocation(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, NewLocation)
            Else
                Dim NewInsertion() As Double = TextEntity.InsertionPoint
                NewInsertion(1) = value
                TextEntity.InsertionPoint = NewInsertion
            End If
        End Set
    End Property
    Public Property Z() As Double
        Get
            Select Case Elevation_Method.ToUpper
                ' Non-numeric text makes the conversion fail, which the catch turns into 0, so
                ' "N/A" reads as elevation 0 rather than throwing.
                Case "TEXT"
                    Dim TextZ As Double
                    Try
                        TextZ = TextEntity.TextString
                    Catch
                        TextZ = 0
                    End Try
                    Return TextZ
                Case "Z"
                    Return TextEntity.InsertionPoint(2)
                ' An elevation method other than TEXT or Z can only come from a loaded XML node,
                ' and it makes both the getter and the setter throw.
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(ByVal value As Double)
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    ' The value is rounded to CEUtil.ElevationPrecision before formatting with a
                    ' leading zero, so with a precision of 2 the value 0.456 is written as "0.46".
                    value = Math.Round(value, CEUtil.ElevationPrecision)
                    TextEntity.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True, TriState.UseDefault, TriState.UseDefault)
                Case "Z"
                    ' Left-aligned text is placed by its insertion point, other text by its
                    ' alignment point.
                    Dim BasePoint() As Double = TextEntity.TextAlignmentPoint
                    If TextEntity.Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft Then BasePoint = TextEntity.InsertionPoint
                    Dim NewLocation(2) As Double
                    NewLocation(0) = BasePoint(0)
                    NewLocation(1) = BasePoint(1)
                    NewLocation(2) = value
                    ' Moving the whole entity changes only the elevation and leaves X and Y where
                    ' the base point was.
                    TextEntity.Move(BasePoint, NewLocation)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Replaces the whole text; with the TEXT method this also changes the elevation that Z
    ''' reports.
    ''' </summary>
    Public Property Text() As String
        Get
            Return TextEntity.TextString
        End Get
        Set(ByVal value As String)
            TextEntity.TextString = value
        End Set
    End Property

    ''' <summary>
    ''' Rotation of the text entity, in radians as the AutoCAD COM API uses.
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return TextEntity.Rotation
        End Get
        Set(value As Double)
            TextEntity.Rotation = value
        End Set
    End Property

    Public ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition() As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' Handle plus method, for example "2F1-TEXT"; unlike the block link there is no attribute
    ''' part.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return Handle & "-" & Elevation_Method
        End Get
    End Property
    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Same layout as the block description; the current text is shown only when TextEntity is set,
    ''' otherwise the first line just ends.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim msg As String = ""
        Dim addspace As String = Relationship_Global_Functions.Spaces(Indent)

        msg = msg & addspace & "Text Item, "
        If TextEntity IsNot Nothing Then
            msg = msg & "Current Text " & TextEntity.TextString & vbNewLine
        Else
            msg = msg + vbNewLine
        End If

        If _IsRelationshipBroken Then
            msg = msg & addspace & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If

        msg = msg & addspace & "Elevation Method: " & Elevation_Method & vbNewLine
        msg = msg & addspace & "Handle: " & Handle

        Return msg
    End Function
    ''' <summary>
    ''' Produces, for example, "TEXT::105.25::Attribute::Z", where the last part is the elevation
    ''' method.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "TEXT::" & TextEntity.TextString & "::Attribute::" & Elevation_Method
    End Function
    ''' <summary>
    ''' Only the elevation method and the handle are passed to AddStringToResult, in that order.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim ListOfValues As New ResultBuffer

        AddStringToResult(ListOfValues, "Elevation Method", Elevation_Method)
        AddStringToResult(ListOfValues, "Handle", Handle)

        Return ListOfValues
    End Function
    ''' <summary>
    ''' Erases the text entity from the drawing, not just this link.
    ''' </summary>
    Public Sub Delete()
        TextEntity.Delete()
    End Sub

    ''' <summary>
    ''' Handle is kept even when TextEntity could not be resolved, so reports on broken links can
    ''' still name it.
    ''' </summary>
    Private Elevation_Method As String, Handle As String
    Private TextEntity As Autodesk.AutoCAD.Interop.Common.AcadText

End Class
