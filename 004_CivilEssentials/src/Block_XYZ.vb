' Wraps an AutoCAD block reference as an XYZ target. X and Y are the insertion point's first two
' coordinates. Z is either its third coordinate (method "Z") or the number written in a named
' attribute (method "ATTRIBUTE"). Instances come from a stored XML node whose HANDLE is resolved
' in the drawing, or from a live block with or without an attribute name; the live constructors
' fix the method, build the XML node and mark the instance dirty. Text reads and writes the
' attribute picked by name, the same one Z uses in attribute mode. Resolution failures set a
' broken flag and add to a reason string instead of throwing.
Option Compare Text

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land

Imports System.Xml
Class Block_XYZ
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private Elevation_Method As String
    ''' <summary>
    ''' Set only in attribute mode; otherwise it stays Nothing, which VB string concatenation and
    ''' comparison treat as an empty string.
    ''' </summary>
    Private Attribute_Name As String
    Private Handle As String
    Private blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
    Private _IsDirty As Boolean

    ''' <summary>
    ''' HANDLE and ELEVATION_METHOD are required, and ATTRIBUTE_NAME too for "ATTRIBUTE". When the
    ''' handle does not resolve, the constructor stops early and blk stays Nothing. The geometry
    ''' members and Delete need a resolved block, so check IsBroken first.
    ''' </summary>
    Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        Dim elemElevationMethod As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = elemElevationMethod.InnerText

        Dim elemHandle As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim sHandle As String = elemHandle.InnerText
        Handle = elemHandle.InnerText

        ' Unlike the COGO point wrapper, the handle is resolved in the AutoCAD COM document rather
        ' than the Civil 3D one.
        Dim DwgDoc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument
        Dim theObject As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            theObject = DwgDoc.HandleToObject(sHandle)
        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try

        ' Option Compare Text makes this type-name match ignore case.
        If theObject.ObjectName = "AcDbBlockReference" Then
            blk = theObject
            ' ToUpper makes the method test case-insensitive, so a stored "attribute" also reads
            ' the name.
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                Dim elemAttributeName As XmlNode = XMLDefinition.SelectSingleNode("ATTRIBUTE_NAME")
                Attribute_Name = elemAttributeName.InnerText
            End If
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AcDbBlockReference (" & Handle & ")"
        End If

    End Sub
    Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        blk = NewBlock
        ' Without an attribute name the method is fixed to "Z", so Z follows the insertion point.
        Elevation_Method = "Z"
        CreateXMLDefinition()
        Dim elemHandle As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = elemHandle.InnerText
        _IsDirty = True

    End Sub

    Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        blk = NewBlock
        Elevation_Method = "ATTRIBUTE"
        ' The name is stored upper-cased in the XML; tag comparisons ignore case anyway under
        ' Option Compare Text.
        Attribute_Name = NewAttributeName.ToUpper
        CreateXMLDefinition()
        Dim elemHandle As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = elemHandle.InnerText
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Writes the HANDLE and ELEVATION_METHOD children that the XML constructor reads, plus
    ''' ATTRIBUTE_NAME only in attribute mode, under a BLOCKXYZ element. blk must be set, because
    ''' its handle is read unconditionally.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim doc As XmlDocument = New XmlDocument()
        Dim elemHandle As XmlElement = doc.CreateElement("HANDLE")
        Dim elemElevationMethod As XmlElement = doc.CreateElement("ELEVATION_METHOD")
        Dim elemAttributeName As XmlElement = doc.CreateElement("ATTRIBUTE_NAME")
        elemHandle.InnerText = blk.Handle
        elemElevationMethod.InnerText = Elevation_Method
        ' Under Option Compare Text this test ignores case, as does the one in Key.
        If Elevation_Method = "ATTRIBUTE" Then
            elemAttributeName.InnerText = Attribute_Name
        End If

        XMLDefinition = doc.CreateElement("BLOCKXYZ")
        XMLDefinition.AppendChild(elemHandle)
        XMLDefinition.AppendChild(elemElevationMethod)
        If Elevation_Method = "ATTRIBUTE" Then
            XMLDefinition.AppendChild(elemAttributeName)
        End If
    End Sub

    Public ReadOnly Property IsDirty As Boolean
        Get
            IsDirty = _IsDirty
        End Get
    End Property

    Public Property X As Double
        Get
            ' InsertionPoint returns a three-element array of X, Y and Z; index 0 is X.
            X = blk.InsertionPoint(0)
        End Get
        Set(value As Double)
            ' The array is edited and then assigned back as a whole, and only that assignment
            ' moves the block; Y and Z follow the same pattern.
            Dim InsPoint As Object = blk.InsertionPoint
            InsPoint(0) = value
            blk.InsertionPoint = InsPoint
        End Set
    End Property

    Public Property Y As Double
        Get
            Y = blk.InsertionPoint(1)
        End Get
        Set(value As Double)
            Dim InsPoint As Object = blk.InsertionPoint
            InsPoint(1) = value
            blk.InsertionPoint = InsPoint
        End Set
    End Property

    Public Property Z As Double
        Get
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                ' Each returned entry is type-checked before the cast, and the loop runs over the
                ' array's own bounds.
                Dim theAttributes As Object = blk.GetAttributes()
                If Not theAttributes Is Nothing Then
                    If TypeOf theAttributes Is Array Then
                        Dim AttributeArray As Object() = DirectCast(theAttributes, Object())
                        For i As Integer = LBound(AttributeArray) To UBound(AttributeArray)
                            Dim obj As Object = AttributeArray(i)
                            If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                                Dim attrib As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = DirectCast(obj, Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)
                                ' The first attribute whose tag matches, ignoring case, wins. If
                                ' none matches or the block has no attributes, Z stays at its
                                ' default of 0.
                                If attrib.TagString = Attribute_Name Then
                                    ' CDbl parses using the current culture: text such as "102.35"
                                    ' gives 102.35, and non-numeric text throws.
                                    Z = CDbl(attrib.TextString)
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If
            Else
                Z = blk.InsertionPoint(2)
            End If
        End Get
        Set(value As Double)
            ' With the Z method the insertion point Z is set. Otherwise it writes every attribute
            ' whose tag matches, not just the first.
            If Elevation_Method.ToUpper <> "ATTRIBUTE" Then
                Dim InsPoint As Object = blk.InsertionPoint
                InsPoint(2) = value
                blk.InsertionPoint = InsPoint
                Exit Property
            End If
            Dim theAttributes As Object = blk.GetAttributes()
            If Not theAttributes Is Nothing Then
                If TypeOf theAttributes Is Array Then
                    Dim AttributeArray As Object() = DirectCast(theAttributes, Object())
                    For i As Integer = LBound(AttributeArray) To UBound(AttributeArray)
                        Dim obj As Object = AttributeArray(i)
                        If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                            Dim attrib As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = DirectCast(obj, Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)
                            If attrib.TagString = Attribute_Name Then
                                ' Grouping is turned off so that CDbl in the getter can parse the
                                ' text back: with precision 3, 1234.5 is written as "1234.500",
                                ' without a thousands separator.
                                attrib.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.UseDefault, TriState.UseDefault, TriState.False)
                            End If
                        End If
                    Next

                End If
            End If
        End Set

    End Property

    ''' <summary>
    ''' Returns the text of the first attribute whose tag matches Attribute_Name, or Nothing if none
    ''' does. Outside attribute mode the name is Nothing, which compares as an empty string, so only
    ''' an attribute with an empty tag could match.
    ''' </summary>
    Public Property Text As String
        Get
            Dim theAttributes As Object = blk.GetAttributes()
            If Not theAttributes Is Nothing Then
                If TypeOf theAttributes Is Array Then
                    Dim AttributeArray As Object() = DirectCast(theAttributes, Object())
                    For i As Integer = LBound(AttributeArray) To UBound(AttributeArray)
                        Dim obj As Object = AttributeArray(i)
                        If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                            Dim attrib As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = DirectCast(obj, Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)
                            If attrib.TagString = Attribute_Name Then
                                Text = attrib.TextString
                                Exit For
                            End If
                        End If
                    Next

                End If
            End If
        End Get
        Set(ByVal Value As String)
            ' Unlike the getter, this writes the value to every matching attribute; in attribute
            ' mode it overwrites the same text Z reads.
            Dim theAttributes As Object = blk.GetAttributes()
            If Not theAttributes Is Nothing Then
                If TypeOf theAttributes Is Array Then
                    Dim AttributeArray As Object() = DirectCast(theAttributes, Object())
                    For i As Integer = LBound(AttributeArray) To UBound(AttributeArray)
                        Dim obj As Object = AttributeArray(i)
                        If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                            Dim attrib As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = DirectCast(obj, Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)
                            If attrib.TagString = Attribute_Name Then
                                attrib.TextString = Value
                            End If
                        End If
                    Next

                End If
            End If
        End Set
    End Property

    Public Property Angle As Double
        Get
            ' The block's rotation is passed through unchanged, with no unit conversion.
            Angle = blk.Rotation
        End Get
        Set(value As Double)
            blk.Rotation = value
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
            ' Attribute mode keys by attribute name, so handle "2A3" with tag "ELEV" gives
            ' "2A3-ELEV". One block can therefore have an entry per attribute alongside a "2A3-Z"
            ' entry.
            If Elevation_Method = "ATTRIBUTE" Then
                Key = Handle & "-" & Attribute_Name
            Else
                Key = Handle & "-" & Elevation_Method
            End If
        End Get
    End Property

    Public ReadOnly Property ItemHandle() As String
        Get
            ItemHandle = Handle
        End Get
    End Property

    ''' <summary>
    ''' Builds an indented summary of block name, broken reason if any, attribute name (empty
    ''' outside attribute mode), method and handle, joined by CRLF.
    ''' </summary>
    Function ToDescription(ByVal Indent As Integer) As String
        Dim Desc As String = ""
        Dim SpaceString As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Indent4 As Integer = Indent + 4
        Desc = Desc & SpaceString & "Insert Block: "
        If Not blk Is Nothing Then
            Desc = Desc & blk.Name & vbCrLf
        End If

        If _IsRelationshipBroken Then
            Desc = Desc & SpaceString & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        Desc = Desc & SpaceString & "Attribute: " & Attribute_Name & vbCrLf
        Desc = Desc & SpaceString & "Elevation Method: " & Elevation_Method & vbCrLf
        Desc = Desc & SpaceString & "Block Handle: " & Handle
        ToDescription = Desc
    End Function

    Public Overrides Function ToString() As String
        ' Example: "Insert Block::MARKER::Attribute::ELEV"; the attribute part is empty in Z mode.
        ToString = "Insert Block::" & If(blk Is Nothing, "", blk.Name) & "::Attribute::" & Attribute_Name
    End Function

    Function ToList() As ResultBuffer
        ' Always returns a buffer, with empty strings for a missing block or attribute name,
        ' unlike the COGO wrapper, which returns Nothing.
        Dim TheList As New ResultBuffer()
        ceResultBuffer.AddStringToResult(TheList, "Insert Block", If(blk Is Nothing, "", blk.Name))
        ceResultBuffer.AddStringToResult(TheList, "Attribute", Attribute_Name)
        ceResultBuffer.AddStringToResult(TheList, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(TheList, "Block Handle", Handle)
        ToList = TheList
    End Function

    Sub Delete()
        ' Erases the block reference itself from the drawing.
        blk.Delete()
    End Sub
End Class
