' Links one AutoCAD block reference to an XML record so its position and elevation can be read and
' written as X, Y and Z. The elevation comes either from the insertion point's Z or from the text
' of a named attribute, chosen by the ELEVATION_METHOD value. An instance is built in one of two
' ways. From a stored BLOCKXYZ node, the handle is resolved in the active document and the item is
' flagged broken if that fails. From a live block, a fresh node is generated and the item is
' marked dirty. Callers persist XMLNodeDefinition and match items by Key.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices

Friend Class Block_XYZ

    ''' <summary>
    ''' Set only by the XML constructor, when the handle cannot be resolved or points to something
    ''' other than a block reference; each problem appends its own " || " reason to the text below.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' Either the node passed to the XML constructor or one produced by CreateXMLDefinition.
    ''' </summary>
    Private XMLDefinition As XmlNode
    Private Elevation_Method As String
    Private Attribute_Name As String
    Private Handle As String
    ''' <summary>
    ''' Stays Nothing when the XML constructor flags the item broken, so X, Y, Z, Text, Angle and
    ''' Delete need a resolved block; check IsBroken before using them.
    ''' </summary>
    Private blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference

    ''' <summary>
    ''' Set only by the two constructors that take a live block; nothing in this class clears it.
    ''' </summary>
    Private _IsDirty As Boolean

    ''' <summary>
    ''' Expects ELEVATION_METHOD and HANDLE children; if either is missing, SelectSingleNode returns
    ''' Nothing and reading InnerText throws. The handle is looked up in the active document, so the
    ''' node must describe the drawing that is currently open.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode)

        'Store Definition
        XMLDefinition = XMLInfo

        'Get Elevation Method
        Dim tmp As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = tmp.InnerText

        'Get Block Handle
        tmp = XMLDefinition.SelectSingleNode("HANDLE")
        Dim nHandle As String = tmp.InnerText
        Handle = tmp.InnerText
        Dim tmpNode As XmlNode

        'Check If Entity is Valid
        Dim currACAPP As AcadApplication = ceApp.AcadCOMApp
        Dim currACDOC As AcadDocument = currACAPP.ActiveDocument
        Dim currACEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity
        ' A handle that no longer resolves, for example after the block was erased, makes
        ' HandleToObject fail. This is recorded as a broken relationship instead of propagating,
        ' and blk stays Nothing.
        Try
            currACEnt = currACDOC.HandleToObject(nHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try

        ' Any other entity type also marks the item broken; construction then finishes normally
        ' with blk unset.
        If currACEnt.ObjectName = "AcDbBlockReference" Then

            blk = currACEnt

            'Get Attribute Name
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                tmpNode = XMLDefinition.SelectSingleNode("ATTRIBUTE_NAME")
                Attribute_Name = tmpNode.InnerText
            End If

        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a AcDbBlockReference (" & Handle & ")"
        End If


    End Sub

    ''' <summary>
    ''' Uses the insertion point's Z as the elevation. The handle is read back from the generated
    ''' node, so it comes from the block itself.
    ''' </summary>
    Public Sub New(NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)

        blk = NewBlock
        Elevation_Method = "Z"
        CreateXMLDefinition()

        'Grab Handle
        Dim tmp As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = tmp.InnerText
        _IsDirty = True
    End Sub

    ''' <summary>
    ''' The elevation comes from the attribute whose tag equals this name. The name is upper-cased
    ''' here, so passing "elev" stores and compares "ELEV".
    ''' </summary>
    Public Sub New(NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, NewAttributeName As String)

        blk = NewBlock
        Elevation_Method = "ATTRIBUTE"
        Attribute_Name = NewAttributeName.ToUpper

        CreateXMLDefinition()

        'Grab Handle
        Dim tmp As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = tmp.InnerText
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Builds BLOCKXYZ with HANDLE, ELEVATION_METHOD and, only for the exact value "ATTRIBUTE",
    ''' ATTRIBUTE_NAME, so blk and both fields must be set before the call. The element belongs to a
    ''' new XmlDocument and is not attached to it; a caller adding it to another document has to
    ''' import it first.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim TmpXMLDOC As XmlDocument

        'New node for entity
        TmpXMLDOC = New XmlDocument
        Dim BlkHandleElement As XmlElement = TmpXMLDOC.CreateElement("HANDLE")
        Dim ElevationMethodElement As XmlElement = TmpXMLDOC.CreateElement("ELEVATION_METHOD")
        Dim AttributeNameElement As XmlElement = TmpXMLDOC.CreateElement("ATTRIBUTE_NAME")

        BlkHandleElement.InnerText = blk.Handle
        ElevationMethodElement.InnerText = Elevation_Method
        If Elevation_Method = "ATTRIBUTE" Then
            AttributeNameElement.InnerText = Attribute_Name
        End If

        XMLDefinition = TmpXMLDOC.CreateElement("BLOCKXYZ")
        XMLDefinition.AppendChild(BlkHandleElement)
        XMLDefinition.AppendChild(ElevationMethodElement)
        If Elevation_Method = "ATTRIBUTE" Then
            XMLDefinition.AppendChild(AttributeNameElement)
        End If

    End Sub

    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public Property X As Double
        Get
            Return blk.InsertionPoint(0)
        End Get
        Set(value As Double)
            ' The whole insertion point is written back with only X replaced, so Y and Z keep
            ' their values; the Y and Z setters follow the same pattern.
            Dim pt As Double() = blk.InsertionPoint
            pt(0) = value
            blk.InsertionPoint = pt
        End Set
    End Property
    Public Property Y As Double
        Get
            Return blk.InsertionPoint(1)
        End Get
        Set(value As Double)
            Dim pt As Double() = blk.InsertionPoint
            pt(1) = value
            blk.InsertionPoint = pt
        End Set
    End Property
    Public Property Z As Double
        Get
            ' In attribute mode, the text of the first attribute whose tag matches is converted to
            ' Double, so "102.50" gives 102.5. With no attributes or no matching tag, Exit
            ' Property leaves the default 0.
            If Elevation_Method.ToUpper = "ATTRIBUTE" Then
                Dim tmp As Object = blk.GetAttributes
                If tmp Is Nothing Then Exit Property
                If TypeOf (tmp) Is Array Then
                    Dim itmp As Object
                    Dim ctmp As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                    For Each itmp In tmp
                        If TypeOf itmp Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                            ctmp = itmp
                            If ctmp.TagString = Attribute_Name Then
                                Return ctmp.TextString
                            End If
                        End If
                    Next
                End If
            Else
                Return blk.InsertionPoint(2)
            End If
        End Get
        Set(value As Double)

            ' With the Z method the insertion point Z is set. Otherwise the named attribute is
            ' written; every attribute with a matching tag is updated.
            If Elevation_Method.ToUpper <> "ATTRIBUTE" Then
                Dim pt As Double() = blk.InsertionPoint
                pt(2) = value
                blk.InsertionPoint = pt
                Return
            End If
            Dim tmp As Object = blk.GetAttributes
            If tmp Is Nothing Then Return
            If TypeOf (tmp) Is Array Then
                Dim itmp As Object
                Dim ctmp As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                For Each itmp In tmp
                    If TypeOf itmp Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        ctmp = itmp
                        If ctmp.TagString = Attribute_Name Then
                            ' Writes ElevationPrecision decimals without digit grouping, so with a
                            ' precision of 2 the value 1234.567 is written as "1234.57". Every
                            ' attribute carrying the tag receives the same text.
                            ctmp.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        End If
                    End If
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works on the attribute named by Attribute_Name whatever the elevation method is; the getter
    ''' returns Nothing when no tag matches.
    ''' </summary>
    Public Property Text As String
        Get
            Dim tmp As Object = blk.GetAttributes
            If tmp Is Nothing Then Exit Property
            If TypeOf (tmp) Is Array Then
                Dim itmp As Object
                Dim ctmp As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                For Each itmp In tmp
                    If TypeOf itmp Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        ctmp = itmp
                        If ctmp.TagString = Attribute_Name Then
                            Return ctmp.TextString
                        End If
                    End If
                Next
            End If

        End Get
        Set(value As String)

            Dim tmp As Object = blk.GetAttributes
            If tmp Is Nothing Then Exit Property
            If TypeOf (tmp) Is Array Then
                Dim itmp As Object
                Dim ctmp As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
                For Each itmp In tmp
                    If TypeOf itmp Is Autodesk.AutoCAD.Interop.Common.AcadAttributeReference Then
                        ctmp = itmp
                        If ctmp.TagString = Attribute_Name Then
                            ctmp.TextString = value
                        End If
                    End If
                Next
            End If

        End Set
    End Property
    Public Property Angle As Double
        Get
            Return blk.Rotation
        End Get
        Set(value As Double)
            blk.Rotation = value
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
    ''' <summary>
    ''' Attribute mode gives handle-attribute, such as "2A4-ELEV", and otherwise handle-method, such
    ''' as "2A4-Z". Two attributes of one block therefore get distinct keys.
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
    ''' Builds a multi-line description indented by Spaces(Indent). blk is checked before its name
    ''' is read, so a broken item can still be described along with its accumulated reason.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String

        Dim ReturnString As String = ""
        Dim spc As String = Relationship_Global_Functions.Spaces(Indent)
        Dim newindent As Integer = Indent + 4

        'Description
        ReturnString &= spc & "Insert Block: "
        If Not blk Is Nothing Then
            ReturnString &= blk.Name & vbCrLf
        End If
        If _IsRelationshipBroken Then ReturnString &= spc & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        ReturnString &= spc & "Attribute: " & Attribute_Name & vbCrLf
        ReturnString &= spc & "Elevation Method: " & Elevation_Method & vbCrLf
        ReturnString &= spc & "Block Handle: " & Handle

        Return ReturnString

    End Function
    Public Overrides Function ToString() As String
        Return "Insert Block::" & If(blk Is Nothing, "", blk.Name) & "::Attribute::" & Attribute_Name
    End Function
    ''' <summary>
    ''' Carries the same four facts as ToDescription, as labelled string entries added by
    ''' ceResultBuffer.AddStringToResult; a missing block gives an empty name.
    ''' </summary>
    Public Function ToList() As ResultBuffer

        Dim ReturnValue As New ResultBuffer()
        ceResultBuffer.AddStringToResult(ReturnValue, "Insert Block", If(blk Is Nothing, "", blk.Name))
        ceResultBuffer.AddStringToResult(ReturnValue, "Attribute", Attribute_Name)
        ceResultBuffer.AddStringToResult(ReturnValue, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(ReturnValue, "Block Handle", Handle)

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Erases the block itself from the drawing, not only the link; the XML node is left for the
    ''' caller to drop.
    ''' </summary>
    Public Sub Delete()

        blk.Delete()

    End Sub

End Class
