' Links one block reference in the active drawing to an elevation source: either the Z of its
' insertion point or the numeric value of one named attribute. An instance is built either from a
' saved BLOCKXYZ XML node, whose handle is resolved back to an entity, or from a live block
' reference. In the second case CreateXMLDefinition writes that node and the instance starts
' dirty. The X, Y, Z, Text and Angle properties then read and write the drawing entity directly,
' while Key, ToDescription, ToString and ToList report on the link. A handle that cannot be
' resolved to a block reference leaves the instance marked broken with blk unset.
Imports Autodesk.AutoCAD.DatabaseServices

Class Block_XYZ

    ''' <summary>
    ''' Set when the stored handle cannot be resolved to a block reference; the reason text below
    ''' then says why.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Each failure appends a segment starting with " || ", so several reasons can accumulate in
    ''' one string.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' The BLOCKXYZ node this link was loaded from or built by CreateXMLDefinition, returned
    ''' unchanged by XMLNodeDefinition.
    ''' </summary>
    Private XMLDefinition As Xml.XmlNode

    ''' <summary>
    ''' Rebuilds a link from a saved node; the ELEVATION_METHOD and HANDLE children must both exist,
    ''' since InnerText is read from each without a check.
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

            ' HandleToObject throws for a handle with no entity in the active document; the catch
            ' records the break and leaves before blk is set, so blk stays Nothing.
            Try
                Ent = .HandleToObject(ItemHandle)
            Catch
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
                Exit Sub
            End Try

            ' Only block references are accepted; any other entity type marks the link broken, but
            ' the constructor still runs to its end.
            If Ent.ObjectName = "AcDbBlockReference" Then
                blk = CType(Ent, Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
                ' The method is compared case-insensitively here, so "attribute" in the XML also
                ' loads ATTRIBUTE_NAME; with the Z method no attribute name is read.
                If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                    Dim XMLAttributeName As Xml.XmlNode = XMLDefinition.SelectSingleNode("ATTRIBUTE_NAME")
                    Attribute_Name = XMLAttributeName.InnerText
                End If
            Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Entity is not a AcDbBlockReference (" & Handle & ")"
            End If


        End With

    End Sub
    ''' <summary>
    ''' Creates a link that takes elevation from the insertion point Z; the handle is read back from
    ''' the freshly built node, so Handle and the XML agree. _IsDirty is True only for links created
    ''' this way, never for ones loaded from XML.
    ''' </summary>
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        blk = NewBlock
        Elevation_Method = "Z"
        CreateXMLDefinition()
        Dim XMLItemHandle As Xml.XmlNode
        XMLItemHandle = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = XMLItemHandle.InnerText

        _IsDirty = True

    End Sub
    ''' <summary>
    ''' Creates a link whose elevation is the numeric text of the attribute tagged NewAttributeName.
    ''' The name is upper-cased first, so Z and Text match tags exactly against that form: "elev"
    ''' matches only a tag "ELEV".
    ''' </summary>
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        blk = NewBlock

        Elevation_Method = "ATTRIBUTE"

        Attribute_Name = NewAttributeName.ToUpper

        CreateXMLDefinition()

        Dim XMLItemHandle As Xml.XmlNode
        XMLItemHandle = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = XMLItemHandle.InnerText

        _IsDirty = True


    End Sub
    ''' <summary>
    ''' Builds a BLOCKXYZ element in a new standalone XmlDocument with HANDLE, ELEVATION_METHOD and,
    ''' only for the ATTRIBUTE method, ATTRIBUTE_NAME. blk, Elevation_Method and Attribute_Name must
    ''' be set before the call.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New System.Xml.XmlDocument

        Dim NewHandle As Xml.XmlElement = XMLDoc.CreateElement("HANDLE")
        Dim NewElevation_Method As Xml.XmlElement = XMLDoc.CreateElement("ELEVATION_METHOD")
        Dim NewAttribute_Name As Xml.XmlElement = XMLDoc.CreateElement("ATTRIBUTE_NAME")

        NewHandle.InnerText = blk.Handle
        NewElevation_Method.InnerText = Elevation_Method
        If Elevation_Method = "ATTRIBUTE" Then NewAttribute_Name.InnerText = Attribute_Name

        XMLDefinition = XMLDoc.CreateElement("BLOCKXYZ")

        XMLDefinition.AppendChild(NewHandle)
        XMLDefinition.AppendChild(NewElevation_Method)
        If Elevation_Method = "ATTRIBUTE" Then XMLDefinition.AppendChild(NewAttribute_Name)
    End Sub

    Private _IsDirty As Boolean
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    ''' <summary>
    ''' X and Y write the whole three-element insertion point back after changing one coordinate, so
    ''' the other two coordinates are kept.
    ''' </summary>
    Public Property X() As Double
        Get
            Return blk.InsertionPoint(0)
        End Get
        Set(ByVal value As Double)
            Dim NewLocation() As Double = blk.InsertionPoint
            NewLocation(0) = value
            blk.InsertionPoint = NewLocation
        End Set
    End Property
    Public Property Y() As Double
        Get
            Return blk.InsertionPoint(1)
        End Get
        Set(ByVal value As Double)
            Dim NewLocation() As Double = blk.InsertionPoint
            NewLocation(1) = value
            blk.InsertionPoint = NewLocation
        End Set
    End Property
    Public Property Z() As Double
        Get
            ' The first attribute whose tag equals Attribute_Name supplies the value, converted
            ' from its text: "105.25" gives 105.25. If no tag matches, the getter returns 0, the
            ' Double default; non-numeric text makes the conversion throw.
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                For Each attr In blk.GetAttributes
                    If TypeOf attr Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        Dim Target As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = attr
                        If Target.TagString = Attribute_Name Then
                            Return CType(Target.TextString, Double)
                        End If
                    End If
                Next
            Else
                Return blk.InsertionPoint(2)
            End If
        End Get
        Set(ByVal value As Double)
            ' With the Z method the insertion point Z is set instead of an attribute.
            If Elevation_Method.ToUpper <> "ATTRIBUTE" Then
                Dim NewLocation() As Double = blk.InsertionPoint
                NewLocation(2) = value
                blk.InsertionPoint = NewLocation
                Exit Property
            End If
            ' Every attribute with the matching tag is rewritten, not just the first. The value is
            ' formatted to CEUtil.ElevationPrecision decimals without digit grouping, so with a
            ' precision of 2 the value 1234.567 becomes "1234.57".
            For Each attr In blk.GetAttributes
                If TypeOf attr Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                    Dim Target As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = attr
                    If Target.TagString = Attribute_Name Then
                        Target.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.UseDefault, TriState.UseDefault, TriState.False)
                    End If
                End If
            Next
        End Set
    End Property
    Public Property Text() As String
        ' Effectively, with a block, the only text that we'll have is the Attribute value

        Get
            ' Returns the first matching attribute's text, or Nothing when no tag matches; the
            ' setter below writes to every matching attribute.
            For Each attr In blk.GetAttributes
                If TypeOf attr Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                    Dim Target As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = attr
                    If Target.TagString = Attribute_Name Then
                        Return Target.TextString
                    End If
                End If
            Next
        End Get
        Set(ByVal value As String)
            For Each attr In blk.GetAttributes
                If TypeOf attr Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                    Dim Target As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = attr
                    If Target.TagString = Attribute_Name Then
                        Target.TextString = value
                    End If
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Rotation of the block reference, in radians as the AutoCAD COM API uses.
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return blk.Rotation
        End Get
        Set(value As Double)
            blk.Rotation = value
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
    ''' Identifies the link by handle plus elevation source, for example "2F1-ELEV" for the
    ''' attribute method or "2F1-Z" for the insertion point. Only an exact "ATTRIBUTE" uses the
    ''' attribute name here.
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
    ''' Builds a multi-line report indented by Spaces(Indent); the block name is added only when blk
    ''' is set, and the break reason only for broken links.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim msg As String = ""
        Dim addspace As String = Relationship_Global_Functions.Spaces(Indent)

        msg = msg & addspace & "Insert Block: "
        If blk IsNot Nothing Then msg = msg & blk.Name & vbNewLine

        If _IsRelationshipBroken Then
            msg = msg & addspace & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If

        msg = msg & addspace & "Attribute: " & Attribute_Name & vbNewLine
        msg = msg & addspace & "Elevation Method: " & Elevation_Method & vbNewLine
        msg = msg & addspace & "Block Handle: " & Handle

        Return msg
    End Function
    ''' <summary>
    ''' Produces, for example, "Insert Block::TREE::Attribute::ELEV"; the name part is empty when
    ''' blk is Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Insert Block::" & If(blk Is Nothing, "", blk.Name) & "::Attribute::" & Attribute_Name
    End Function
    ''' <summary>
    ''' Passes four label/value pairs to AddStringToResult in a fixed order: block name, attribute,
    ''' elevation method, handle.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim ListOfValues As New ResultBuffer

        AddStringToResult(ListOfValues, "Insert Block", If(blk Is Nothing, "", blk.Name))
        AddStringToResult(ListOfValues, "Attribute", Attribute_Name)
        AddStringToResult(ListOfValues, "Elevation Method", Elevation_Method)
        AddStringToResult(ListOfValues, "Block Handle", Handle)

        Return ListOfValues
    End Function
    ''' <summary>
    ''' Erases the block reference from the drawing, not just this link.
    ''' </summary>
    Public Sub Delete()
        blk.Delete()
    End Sub

    ''' <summary>
    ''' Attribute_Name is set only for the ATTRIBUTE method and stays Nothing otherwise; Handle is
    ''' kept even when the entity could not be resolved.
    ''' </summary>
    Private Attribute_Name As String, Handle As String
    Private Elevation_Method As String
    Private blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference


End Class
