' Puts one of three positioned-text sources (a block attribute, a COGO point or a text entity)
' behind a single X, Y, Text and Angle interface. The type string picks the source. Loading from
' XML reads REFERENCE_ITEM_TYPE and the first child of REFERENCE_ITEM_OBJECT. Each live-object
' constructor builds its wrapper, then CreateXMLDefinition writes that same shape, so a saved
' definition reloads through the XML constructor. Every member switches on the upper-cased type
' and forwards to the one populated wrapper field; the other two stay Nothing. Failures accumulate
' as " || " segments in a reason string, and IsBroken also polls the wrapped item.
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AECC.Interop.Land
Imports System.Linq
Imports Autodesk.AECC.Landdev.Base
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Pipes.Base
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway

Friend Class Update_Text
    'THIS IS AN OVERLOAD CLASS.  IT DETERMINES WHAT TYPE OF POINT IS PASSED AND CREATES THE APPROPRIATE CLASS TYPE.
    'If point type is unknown, return broken.

    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons are appended, never replaced, so the string records every failure seen.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode

    ''' <summary>
    ''' This is the switch key every member uses; the recognised values are BLOCKXYZ, AECCCOGOXYZ
    ''' and TEXTXYZ, compared after ToUpper.
    ''' </summary>
    Private Reference_Item_Type As String
    ''' <summary>
    ''' This holds the wrapped item's own XML element: loaded from the saved definition, or taken
    ''' from the wrapper built by a live constructor.
    ''' </summary>
    Private Reference_Item_Node As System.Xml.XmlNode

    ''' <summary>
    ''' After successful construction only the field matching Reference_Item_Type is non-Nothing.
    ''' </summary>
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ

    Public Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        'format of the XML is the REFERENCE_ITEM then either REFERENCE_BLOCK, REFERENCE_COGO, or TEXT
        Dim xmlNodeType As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        ' These reads sit outside the Try. A missing REFERENCE_ITEM_TYPE or REFERENCE_ITEM_OBJECT
        ' node gives Nothing, so the member access throws out of the constructor.
        Reference_Item_Type = xmlNodeType.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' The first child is the item element itself, matching how CreateXMLDefinition nests the
        ' item's OuterXml inside REFERENCE_ITEM_OBJECT.
        Reference_Item_Node = Reference_Item_Node.FirstChild
        Try
            ' Upper-casing lets "blockxyz" and "BlockXYZ" both match.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ = New Block_XYZ(Reference_Item_Node)
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ = New AeccCogo_XYZ(Reference_Item_Node)
                Case "TEXTXYZ"
                    My_Text_XYZ = New Text_XYZ(Reference_Item_Node)
                Case Else
                    ' Throwing here sends unknown types into the same catch as failures inside the
                    ' wrapper constructors.
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        Catch
            ' The catch covers both an unknown type and a wrapper constructor that throws. In
            ' either case no wrapper field is set, and the recorded reason names the type that
            ' failed.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could not create item: " & Reference_Item_Type.ToUpper
        End Try
    End Sub

    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint)
        Reference_Item_Type = "AECCCOGOXYZ"
        ' The wrapper must exist before Reference_Item_Node and CreateXMLDefinition read its XML,
        ' so this order is required in all three live constructors.
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, "RAW_DESC")
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub

    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub

    Public Sub New(ByVal NewText As Autodesk.AutoCAD.Interop.Common.AcadText)
        'This constructor would not typically be used as the text is generally the thing that needs to be updated.
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, "TEXT")
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Produces REFERENCE_ITEM containing REFERENCE_ITEM_TYPE and REFERENCE_ITEM_OBJECT, with the
    ''' wrapped item's XML inside the latter. Assigning OuterXml to InnerXml re-parses the item into
    ''' this new document, since a node owned by another XmlDocument cannot be appended directly.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New XmlDocument
        Dim XML_Reference_Point As XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM")
        Dim XML_Item_Type As XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim XML_Item_Node As XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_OBJECT")

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                XML_Item_Node.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                XML_Item_Node.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                XML_Item_Node.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case Else
                ' The three live constructors each set a recognised type first, so this branch
                ' only runs for any other type value. XMLDefinition is then left unchanged.
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could not create XML Definition "
                Exit Sub
        End Select

        ' The type is written as stored; the live constructors store it upper-case, so a reload
        ' matches without relying on ToUpper.
        XML_Item_Type.InnerText = Me.Reference_Item_Type

        ' The root joins the document first, then its two children in the order the XML
        ' constructor expects to read them.
        XMLDoc.AppendChild(XML_Reference_Point)
        XML_Reference_Point.AppendChild(XML_Item_Type)
        XML_Reference_Point.AppendChild(XML_Item_Node)
        XMLDefinition = XML_Reference_Point
    End Sub

    ''' <summary>
    ''' An unknown type throws ArgumentException. A recognised type whose wrapper failed to build is
    ''' Nothing and raises NullReferenceException instead, so check IsBroken before reading or
    ''' writing coordinates.
    ''' </summary>
    Public Property X As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.X
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.X
                Case "TEXTXYZ"
                    Return My_Text_XYZ.X
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.X = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.X = value
                Case "TEXTXYZ"
                    My_Text_XYZ.X = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Dispatch follows X; VB names are case-insensitive, so callers may write Y.
    ''' </summary>
    Public Property y As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Y
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Y
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Y
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Y = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Y = value
                Case "TEXTXYZ"
                    My_Text_XYZ.Y = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Text follows the same dispatch and the same exceptions as X.
    ''' </summary>
    Public Property Text As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.text
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.text
                Case "TEXTXYZ"
                    Return My_Text_XYZ.text
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As String)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Text = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Text = value
                Case "TEXTXYZ"
                    My_Text_XYZ.Text = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property

    Public ReadOnly Property IsBroken() As Boolean
        Get
            ' Once set, the flag is returned early, so later calls never append the same reason
            ' again. For example, the first call that finds the block wrapper broken appends " ||
            ' Item Block is Broken ", and every later call returns True at this line.
            If _IsRelationshipBroken = True Then Return True
            ' An unrecognised type matches no case, so the result is just the existing flag; the
            ' XML constructor has already set that flag for unknown types.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    If My_Block_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is nothing. "
                    Else
                        If My_Block_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is Broken "
                        End If
                    End If
                Case "AECCCOGOXYZ"
                    If My_AeccCogo_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is nothing. "
                    Else
                        If My_AeccCogo_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is Broken"
                        End If
                    End If
                Case "TEXTXYZ"
                    If My_Text_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is nothing. "
                    Else
                        If My_Text_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is Broken"
                        End If
                    End If
            End Select
            Return _IsRelationshipBroken 'Cannot return without validating all types.
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    ''' <summary>
    ''' Unlike X, Y and Text, an unrecognised type returns an empty key here rather than throwing.
    ''' </summary>
    Public ReadOnly Property UpdateKey As String
        Get
            'This returns a string that is used in calculating heirarchy.  It tends to be more complicated for points since there is more 
            ' way to reference points.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Key
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Key
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Key
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' An unrecognised type yields an empty handle here rather than an exception.
    ''' </summary>
    Public ReadOnly Property ItemHandle As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.ItemHandle
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.ItemHandle
                Case "TEXTXYZ"
                    Return My_Text_XYZ.ItemHandle
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' An unrecognised type reads as 0, and the setter ignores it silently, so Angle never throws
    ''' for a bad type.
    ''' </summary>
    Public Property Angle As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Angle
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Angle
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Angle
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Angle = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Angle = value
                Case "TEXTXYZ"
                    My_Text_XYZ.Angle = value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' This describes the item as a header line, an optional broken reason, then the wrapper's own
    ''' description indented four more spaces.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim OutString As String = ""

        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim IndentNum As Integer = Indent + 4

        OutString = OutString & Spaces & "Updated Text Item: " & vbNewLine
        ' IsBroken is called rather than the field, so wrapper failures are appended to the reason
        ' before it is printed.
        If Me.IsBroken = True Then OutString = OutString & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Each wrapper is checked for Nothing, so a failed load still describes itself
                ' without throwing.
                If My_Block_XYZ IsNot Nothing Then OutString = OutString & My_Block_XYZ.ToDescription(IndentNum)
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then OutString = OutString & My_AeccCogo_XYZ.ToDescription(IndentNum)
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then OutString = OutString & My_Text_XYZ.ToDescription(IndentNum)
            Case Else
                ' This text is appended without indent or newline.
                OutString = OutString & "Reference Item has invalid xml"
        End Select

        Return OutString
    End Function

    ''' <summary>
    ''' There is no Nothing check here: a recognised type whose wrapper failed to build raises
    ''' NullReferenceException, and an unrecognised type raises ArgumentException.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                Return "Update=" & My_Block_XYZ.ToString
            Case "AECCCOGOXYZ"
                Return "Update=" & My_AeccCogo_XYZ.ToString
            Case "TEXTXYZ"
                Return "Update=" & My_Text_XYZ.ToString
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function

    ''' <summary>
    ''' An "update type" entry naming the kind comes first, followed by the wrapper's own list
    ''' appended after it.
    ''' </summary>
    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim OutList As New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(OutList, "update type", "BLOCKXYZ")
                ceResultBuffer.AddResultBufferToResult(OutList, My_Block_XYZ.ToList)
                Return OutList
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(OutList, "update type", "AECCCOGOXYZ")
                ceResultBuffer.AddResultBufferToResult(OutList, My_AeccCogo_XYZ.ToList)
                Return OutList
            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(OutList, "update type", "TEXTXYZ")
                ceResultBuffer.AddResultBufferToResult(OutList, My_Text_XYZ.ToList)
                Return OutList
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function

    ''' <summary>
    ''' The call goes to the wrapper's Delete for the recognised type; any other type throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub Delete()
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                My_Block_XYZ.Delete()
            Case "AECCCOGOXYZ"
                My_AeccCogo_XYZ.Delete()
            Case "TEXTXYZ"
                My_Text_XYZ.Delete()
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Sub

End Class
