' Wraps a drawing entity (a block reference or a single-line text) as an XYZ point whose elevation
' comes either from the entity's own Z coordinate or from text: one named attribute of the block,
' or the text string itself. Each class is built either from a stored XML node or from a live
' entity. The XML path resolves the stored handle in the active drawing through COM and records a
' broken link when that fails. The entity path generates the XML node itself and marks the object
' dirty. After construction, X, Y, Z, Text and Angle read and write the live entity directly. Key,
' ItemHandle and XMLNodeDefinition expose the stored identity, and ToDescription, ToString and
' ToList report the stored fields.
#If RDS2013 Then
Imports Civil3DAcApp = Autodesk.AutoCAD.Interop.AcadApplication
#Else
Imports Civil3DAcApp = Autodesk.AutoCAD.Interop.AcadApplication
#End If

''' <summary>
''' Block reference whose elevation is either its insertion point Z ("Z") or the numeric text of the
''' attribute whose tag equals Attribute_Name ("ATTRIBUTE").
''' </summary>
Class Block_XYZ
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons accumulate, each prefixed with " || ", so even a single reason starts with that
    ''' separator.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' Holds the caller's node when loaded from XML, or a node built by CreateXMLDefinition when
    ''' created from a block.
    ''' </summary>
    Private XMLDefinition As Xml.XmlNode
    '<BLOCKXYZ>
    '   <ELEVATION_METHOD>"ATTRIBUTE" or "Z"</ELEVATION_METHOD>
    '   <ATTRIBUTE_NAME></ATTRIBUTE_NAME>
    '   <HANDLE>BlockHandle</HANDLE>
    '</BLOCKXYZ>
    Private Elevation_Method As String
    ''' <summary>
    ''' Set only for the ATTRIBUTE method and otherwise left Nothing, which concatenates as an empty
    ''' string in ToDescription, ToString and ToList.
    ''' </summary>
    Private Attribute_Name As String
    Private Handle As String
    ''' <summary>
    ''' Remains Nothing when the handle fails to resolve or names a non-block entity, so every
    ''' member that touches blk requires an unbroken instance.
    ''' </summary>
    Private blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference

    'Mark Dirty Flags
    Private _IsDirty As Boolean

    'Constructors

    Public Sub New(ByVal XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo
        Dim n As Xml.XmlNode
        ' The node must have ELEVATION_METHOD and HANDLE children; a missing child leaves n as
        ' Nothing, and reading InnerText then throws.
        n = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = n.InnerText
        n = XMLDefinition.SelectSingleNode("HANDLE")
        Dim BlockHandle As String = n.InnerText
        Handle = n.InnerText
        ' The handle is resolved against whichever drawing is active, so the XML must belong to
        ' that drawing.
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Civil3DAcApp).ActiveDocument
        Dim ent As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' HandleToObject throws when the handle no longer resolves in the active drawing. The
            ' link is then marked broken and blk stays Nothing, so only ToDescription, ToString,
            ' ToList and the stored fields can still be used.
            ent = doc.HandleToObject(BlockHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try
        ' Checks the object name rather than the interop type; for example, a handle that names a
        ' line marks the item broken with "Entity is not a AcDbBlockReference (handle)".
        If ent.ObjectName = "AcDbBlockReference" Then
            blk = ent
            ' This comparison ignores case, but CreateXMLDefinition and Key compare against
            ' "ATTRIBUTE" exactly.
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                n = XMLDefinition.SelectSingleNode("ATTRIBUTE_NAME")
                ' Taken as stored, without upper-casing, while Z and Text compare tags exactly, so
                ' the stored name must already match the tag's case.
                Attribute_Name = n.InnerText
            End If
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AcDbBlockReference (" & Handle & ")"
        End If
    End Sub
    ''' <summary>
    ''' Z-method link: the elevation is the block's insertion Z, and no attribute name is stored.
    ''' </summary>
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        blk = NewBlock
        Elevation_Method = "Z"
        ' Must run after blk and Elevation_Method are assigned, because CreateXMLDefinition reads
        ' both.
        CreateXMLDefinition()
        Dim n As Xml.XmlNode
        n = XMLDefinition.SelectSingleNode("HANDLE")
        ' Read back from the generated node, so Handle always equals the block's handle at
        ' creation time.
        Handle = n.InnerText
        _IsDirty = True
    End Sub
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        blk = NewBlock
        Elevation_Method = "ATTRIBUTE"
        ' Upper-cased so that it matches TagString under the exact comparisons in Z and Text.
        Attribute_Name = NewAttributeName.ToUpper
        CreateXMLDefinition()
        Dim n As Xml.XmlNode
        n = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = n.InnerText
        _IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds a BLOCKXYZ element owned by a new XmlDocument, so inserting it into another document
    ''' requires importing it there first.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim doc As New Xml.XmlDocument
        Dim Elem_Handle As Xml.XmlElement = doc.CreateElement("HANDLE")
        Dim Elem_ElevationMethod As Xml.XmlElement = doc.CreateElement("ELEVATION_METHOD")
        Dim Elem_AttributeName As Xml.XmlElement = doc.CreateElement("ATTRIBUTE_NAME")
        Elem_Handle.InnerText = blk.Handle
        Elem_ElevationMethod.InnerText = Elevation_Method
        ' The constructors pass exactly "Z" or "ATTRIBUTE", so this case-sensitive test decides
        ' whether ATTRIBUTE_NAME is written.
        If Elevation_Method = "ATTRIBUTE" Then
            Elem_AttributeName.InnerText = Attribute_Name
        End If

        ' The children go in as HANDLE, ELEVATION_METHOD, ATTRIBUTE_NAME; the XML constructor
        ' looks each one up by name, so order does not matter when reading.
        XMLDefinition = doc.CreateElement("BLOCKXYZ")
        XMLDefinition.AppendChild(Elem_Handle)
        XMLDefinition.AppendChild(Elem_ElevationMethod)
        If Elevation_Method = "ATTRIBUTE" Then
            XMLDefinition.AppendChild(Elem_AttributeName)
        End If


    End Sub

    'Dirty
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    Public Property X() As Double
        Get
            ' Like every coordinate member, this reads the live block on each call rather than a
            ' cached value.
            Return blk.InsertionPoint(0)
        End Get
        Set(ByVal value As Double)
            ' The point is read as a whole array, one ordinate is changed, and the whole point is
            ' assigned back; assigning it is what moves the block.
            Dim p() As Double = blk.InsertionPoint
            p(0) = value
            blk.InsertionPoint = p
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return blk.InsertionPoint(1)
        End Get
        Set(ByVal value As Double)
            Dim p() As Double = blk.InsertionPoint
            p(1) = value
            blk.InsertionPoint = p
        End Set
    End Property
    ''' <summary>
    ''' In ATTRIBUTE mode the first matching attribute's text is converted to Double implicitly:
    ''' "102.50" gives 102.5, and non-numeric text throws. If no tag matches, the getter falls
    ''' through and returns 0.
    ''' </summary>
    Public Property Z() As Double
        Get
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                Dim objs As Object = blk.GetAttributes
                ' GetAttributes returns a variant array, and this guard skips blocks that return
                ' no array.
                If objs IsNot Nothing AndAlso TypeOf objs Is Array Then
                    Dim i As Integer
                    Dim atts() As Object = objs
                    ' Uses the array's own bounds instead of assuming it starts at zero.
                    For i = LBound(atts) To UBound(atts)
                        Dim obj As Object = atts(i)
                        If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                            Dim attRef As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                            attRef = obj
                            If attRef.TagString = Attribute_Name Then
                                Return attRef.TextString
                            End If
                        End If
                    Next i
                End If
            Else
                Return blk.InsertionPoint(2)
            End If
        End Get
        Set(ByVal value As Double)
            ' With any method other than ATTRIBUTE the insertion point Z is set. Otherwise it writes
            ' to every attribute whose tag equals Attribute_Name, while the getter returns the first
            ' match only.
            If Elevation_Method.ToUpper <> "ATTRIBUTE" Then
                Dim p() As Double = blk.InsertionPoint
                p(2) = value
                blk.InsertionPoint = p
                Exit Property
            End If
            Dim objs As Object = blk.GetAttributes
            If objs IsNot Nothing AndAlso TypeOf objs Is Array Then
                Dim i As Integer
                Dim atts() As Object = objs
                For i = LBound(atts) To UBound(atts)
                    Dim obj As Object = atts(i)
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        Dim attRef As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                        attRef = obj
                        If attRef.TagString = Attribute_Name Then
                            ' Formats with ElevationPrecision decimals and digit grouping turned
                            ' off, so with precision 2 a value of 1234.5 is written as "1234.50",
                            ' which the getter can convert back.
                            attRef.TextString = FormatNumber(value, CEUtil.ElevationPrecision, , , TriState.False)
                        End If
                    End If
                Next i
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes the attribute matching Attribute_Name whatever the elevation method is; the
    ''' getter returns Nothing when no tag matches, for example on a Z-method instance.
    ''' </summary>
    Public Property Text() As String
        Get
            Dim objs As Object = blk.GetAttributes
            If objs IsNot Nothing AndAlso TypeOf objs Is Array Then
                Dim i As Integer
                Dim atts() As Object = objs
                For i = LBound(atts) To UBound(atts)
                    Dim obj As Object = atts(i)
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        Dim attRef As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                        attRef = obj
                        If attRef.TagString = Attribute_Name Then
                            Return attRef.TextString
                        End If
                    End If
                Next i
            End If
        End Get
        Set(ByVal value As String)
            Dim objs As Object = blk.GetAttributes
            If objs IsNot Nothing AndAlso TypeOf objs Is Array Then
                Dim i As Integer
                Dim atts() As Object = objs
                For i = LBound(atts) To UBound(atts)
                    Dim obj As Object = atts(i)
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        Dim attRef As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                        attRef = obj
                        If attRef.TagString = Attribute_Name Then
                            attRef.TextString = value
                        End If
                    End If
                Next i
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps straight onto the block's rotation, which the COM interface expresses in radians.
    ''' </summary>
    Public Property Angle As Double
        Get
            Return blk.Rotation
        End Get
        Set(ByVal value As Double)
            blk.Rotation = value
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
    ''' <summary>
    ''' Identity string for the link: handle "2F1" with attribute "ELEV" gives "2F1-ELEV", and the Z
    ''' method gives "2F1-Z". A loaded method spelled "attribute" in lowercase falls into the Else
    ''' branch and gives "2F1-attribute".
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            If Elevation_Method = "ATTRIBUTE" Then
                Return Handle & "-" & Attribute_Name
            Else
                Return Handle & "-" & Elevation_Method
            End If
        End Get
    End Property
    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Builds a multi-line report indented by Indent spaces; the block name is added only when the
    ''' handle resolved, and the remaining lines come from stored fields, so broken items can still
    ''' be described.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim s As String = ""
        Dim i As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Prop As Integer = Indent + 4
        s = s & i & "Insert Block: "
        If blk IsNot Nothing Then
            s = s & blk.Name & vbNewLine
        End If
        If _IsRelationshipBroken Then
            s = s & i & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If
        s = s & i & "Attribute: " & Attribute_Name & vbNewLine
        s = s & i & "Elevation Method: " & Elevation_Method & vbNewLine
        s = s & i & "Block Handle: " & Handle
        Return s
    End Function
    Public Overrides Function ToString() As String
        ' Guards blk, so it works for broken items too.
        Return "Insert Block::" & If(blk Is Nothing, "", blk.Name) & "::Attribute::" & Attribute_Name
    End Function
    ''' <summary>
    ''' Returns four label/value string pairs, built through ceResultBuffer, from stored fields and
    ''' the block name when it is available.
    ''' </summary>
    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddStringToResult(rb, "Insert Block", If(blk Is Nothing, "", blk.Name))
        ceResultBuffer.AddStringToResult(rb, "Attribute", Attribute_Name)
        ceResultBuffer.AddStringToResult(rb, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(rb, "Block Handle", Handle)
        Return rb
    End Function
    Public Sub Delete()
        ' Erases the block reference from the drawing; this requires a resolved blk.
        blk.Delete()
    End Sub
End Class
''' <summary>
''' Single-line text whose elevation is either its Z coordinate ("Z") or its own text parsed as a
''' number ("TEXT").
''' </summary>
Class Text_XYZ
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As Xml.XmlNode
    Private Elevation_Method As String
    Private Handle As String
    ''' <summary>
    ''' Left Nothing when the handle does not resolve or names something other than AcDbText.
    ''' </summary>
    Private TextEntity As Autodesk.AutoCAD.Interop.Common.AcadText

    'Mark Dirty Flags
    Private _IsDirty As Boolean

    Public Sub New(ByVal XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo
        Dim n As Xml.XmlNode
        n = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = n.InnerText
        n = XMLDefinition.SelectSingleNode("HANDLE")
        Dim xHandle As String = n.InnerText
        Handle = n.InnerText
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Civil3DAcApp).ActiveDocument
        Dim ent As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' The handle is resolved through AeccCOMApp's active document; a failure marks the
            ' link broken and leaves TextEntity Nothing.
            ent = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(xHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try
        ' Only AcDbText is accepted; any other entity, such as multiline text, marks the link
        ' broken.
        If ent.ObjectName = "AcDbText" Then
            TextEntity = ent
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AcDbText (" & Handle & ")"
        End If
    End Sub
    Public Sub New(ByVal TextItem As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewElevationMethod As String)
        ' Validates case-insensitively and then stores the method upper-cased, so Key and the
        ' Select Case in Z see "TEXT" or "Z".
        If NewElevationMethod.ToUpper <> "TEXT" And NewElevationMethod.ToUpper <> "Z" Then
            Throw New ArgumentException("Invalid Elevation Method")
        End If
        TextEntity = TextItem
        Elevation_Method = NewElevationMethod.ToUpper
        CreateXMLDefinition()
        Dim n As Xml.XmlNode
        n = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = n.InnerText
        _IsDirty = True
    End Sub
    ''' <summary>
    ''' Produces a TEXTXYZ element with only HANDLE and ELEVATION_METHOD; unlike blocks, there is no
    ''' attribute name.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim doc As New Xml.XmlDocument
        Dim Elem_Handle As Xml.XmlElement = doc.CreateElement("HANDLE")
        Dim Elem_ElevationMethod As Xml.XmlElement = doc.CreateElement("ELEVATION_METHOD")
        Elem_Handle.InnerText = TextEntity.Handle
        Elem_ElevationMethod.InnerText = Elevation_Method

        XMLDefinition = doc.CreateElement("TEXTXYZ")
        XMLDefinition.AppendChild(Elem_Handle)
        XMLDefinition.AppendChild(Elem_ElevationMethod)
    End Sub
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public Property X() As Double
        Get
            Return TextEntity.InsertionPoint(0)
        End Get
        Set(ByVal value As Double)
            ' Alignment 0 positions text by InsertionPoint. For any other alignment the entity is
            ' moved from its alignment point to a point that differs only in X: alignment point
            ' (10,5,0) with value 12 moves the text 2 units in X.
            If TextEntity.Alignment <> 0 Then
                Dim arr(2) As Double
                arr(0) = value
                arr(1) = TextEntity.TextAlignmentPoint(1)
                arr(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, arr)
            Else
                Dim p() As Double = TextEntity.InsertionPoint
                p(0) = value
                TextEntity.InsertionPoint = p
            End If
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return TextEntity.InsertionPoint(1)
        End Get
        Set(ByVal value As Double)
            ' Same rule as X: for non-zero alignment, move from the alignment point so that only Y
            ' changes.
            If TextEntity.Alignment <> 0 Then
                Dim arr(2) As Double
                arr(0) = TextEntity.TextAlignmentPoint(0)
                arr(1) = value
                arr(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, arr)
            Else
                Dim p() As Double = TextEntity.InsertionPoint
                p(1) = value
                TextEntity.InsertionPoint = p
            End If

        End Set
    End Property
    ''' <summary>
    ''' In TEXT mode a string that does not convert to Double yields 0 instead of throwing, so "N/A"
    ''' reads as elevation 0. A stored method other than TEXT or Z, which only the XML constructor
    ''' can produce, throws.
    ''' </summary>
    Public Property Z() As Double
        Get
            Dim d As Double
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    Try
                        d = TextEntity.TextString
                    Catch
                        d = 0
                    End Try
                    Return d
                Case "Z"
                    Return TextEntity.InsertionPoint(2)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")

            End Select
        End Get
        Set(ByVal value As Double)
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    ' Rounds and then formats with a leading zero forced, so with precision 2 a
                    ' value of 0.456 becomes "0.46"; digit grouping follows the default setting.
                    value = Math.Round(value, CEUtil.ElevationPrecision)
                    TextEntity.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True)
                Case "Z"
                    ' Uses the alignment point, or the insertion point when alignment is 0, as the
                    ' base point and moves only in Z, so X and Y stay as they are.
                    Dim basePt() As Double = TextEntity.TextAlignmentPoint
                    If TextEntity.Alignment = 0 Then basePt = TextEntity.InsertionPoint
                    Dim arr(2) As Double
                    arr(0) = basePt(0)
                    arr(1) = basePt(1)
                    arr(2) = value
                    TextEntity.Move(basePt, arr)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    Public Property Text() As String
        Get
            ' Raw text access independent of the method; in TEXT mode, writing here also changes
            ' what Z returns.
            Return TextEntity.TextString
        End Get
        Set(ByVal value As String)
            TextEntity.TextString = value
        End Set
    End Property
    Public Property Angle As Double
        Get
            Return TextEntity.Rotation
        End Get
        Set(ByVal value As Double)
            TextEntity.Rotation = value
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
    Public ReadOnly Property Key As String
        Get
            ' Handle plus method, for example "1A3-TEXT" or "1A3-Z".
            Return Handle & "-" & Elevation_Method
        End Get
    End Property
    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' The current text is shown only when the entity resolved; the other lines come from stored
    ''' fields and work for broken items.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim s As String = ""
        Dim i As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Prop As Integer = Indent + 4
        s = s & i & "Text Item, "
        If TextEntity IsNot Nothing Then
            s = s & "Current Text " & TextEntity.TextString & vbNewLine
        Else
            s = s & vbNewLine
        End If
        If _IsRelationshipBroken Then
            s = s & i & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If
        s = s & i & "Elevation Method: " & Elevation_Method & vbNewLine
        s = s & i & "Handle: " & Handle
        Return s
    End Function
    Public Overrides Function ToString() As String
        ' Reads TextEntity directly, so this requires a resolved entity.
        Return "TEXT::" & TextEntity.TextString & "::Attribute::" & Elevation_Method
    End Function
    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Returns only the method and handle pairs.
        ceResultBuffer.AddStringToResult(rb, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(rb, "Handle", Handle)
        Return rb
    End Function
    Public Sub Delete()
        ' Erases the text entity from the drawing; this requires a resolved TextEntity.
        TextEntity.Delete()
    End Sub
End Class
