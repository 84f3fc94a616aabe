' Wraps one text-bearing drawing item (a block attribute, a COGO point or a text entity) so
' callers can read and write its position, text and angle without knowing which kind it is.
' Reference_Item_Type holds the kind as BLOCKXYZ, AECCCOGOXYZ or TEXTXYZ, and every member
' switches on it to reach the one item field that is set. The XML form nests the item's own XML
' under REFERENCE_ITEM_OBJECT beside a REFERENCE_ITEM_TYPE element. The XML constructor reads that
' form back, and the object constructors write it through CreateXMLDefinition. Problems are
' collected as a sticky broken flag plus reason text.
Imports Autodesk.AUTOCAD.INTEROP
Imports Autodesk.AUTOCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports System.Xml
Friend Class Update_Text

    ''' <summary>
    ''' Once set to True, this flag is never cleared, and IsBroken returns early whenever it is set.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private Reference_Item_Type As String
    ''' <summary>
    ''' Holds the wrapped item's own XML, which is the first child of REFERENCE_ITEM_OBJECT.
    ''' </summary>
    Private Reference_Item_Node As XmlNode
    ''' <summary>
    ''' Only the field that matches Reference_Item_Type is ever assigned; the other two stay
    ''' Nothing.
    ''' </summary>
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ

    ''' <summary>
    ''' The TypeNode and REFERENCE_ITEM_OBJECT lookups run before the Try, so a definition missing
    ''' either node throws out of the constructor instead of being marked broken.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo
        'Reference Item Type
        Dim TypeNode As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = TypeNode.InnerText
        'Reference Item
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' FirstChild matches how CreateXMLDefinition stores the item: the item's OuterXml becomes
        ' the only content of REFERENCE_ITEM_OBJECT.
        Reference_Item_Node = Reference_Item_Node.FirstChild
        Try
            ' The type text is upper-cased, so blockxyz and BlockXYZ both select Block_XYZ. An
            ' unknown type throws into the Catch below, like any failure in an item constructor.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ = New Block_XYZ(Reference_Item_Node)
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ = New AeccCogo_XYZ(Reference_Item_Node)
                Case "TEXTXYZ"
                    My_Text_XYZ = New Text_XYZ(Reference_Item_Node)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        Catch
            ' The item field stays Nothing on this path, so members such as X, Text, ToString or
            ' Delete, which call the item directly, are usable only on an instance that is not
            ' broken.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Could not create item: " & Reference_Item_Type.ToUpper
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The object constructors set the type text in upper case before CreateXMLDefinition runs,
    ''' since that method switches on it.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint)
        Reference_Item_Type = "AECCCOGOXYZ"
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
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, "TEXT")
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    ''' <summary>
    ''' Copies the item XML as text into a new document, so XMLDefinition holds its own copy. For a
    ''' text item, the result is REFERENCE_ITEM holding REFERENCE_ITEM_TYPE TEXTXYZ and
    ''' REFERENCE_ITEM_OBJECT containing the Text_XYZ node.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XmlDoc As New XmlDocument
        Dim MainElement As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM")
        Dim ReferenceTypeElement As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim ReferenceElement As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM_OBJECT")

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ReferenceElement.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                ReferenceElement.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                ReferenceElement.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            ' The constructors here always set a known type, so this branch only guards the
            ' dispatch, and it leaves XMLDefinition unchanged.
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Could not create XML Definition "
                Exit Sub
        End Select

        ' The type element is filled only after the item XML is copied, so an unknown type
        ' produces no partial definition.
        ReferenceTypeElement.InnerText = Reference_Item_Type
        XmlDoc.AppendChild(MainElement)
        MainElement.AppendChild(ReferenceTypeElement)
        MainElement.AppendChild(ReferenceElement)
        XMLDefinition = MainElement
    End Sub
    ''' <summary>
    ''' X, y and Text all forward get and set to the active item and throw ArgumentException for an
    ''' unknown type.
    ''' </summary>
    Public Property X() As Double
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
        Set(ByVal value As Double)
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
    Public Property y() As Double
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
        Set(ByVal value As Double)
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
    Public Property Text() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Text
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Text
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Text
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(ByVal value As String)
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
    ''' <summary>
    ''' This getter has side effects. While the flag is not yet set, it checks the item field and
    ''' the item's own IsBroken; on failure it sets the flag and appends a reason. Because of the
    ''' early return, each reason is added at most once.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            If _IsRelationshipBroken = True Then Return _IsRelationshipBroken
            ' An unrecognised type matches no case here and reports False unless the flag was
            ' already set.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    If My_Block_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason &= " || Item Block is nothing. "
                    Else
                        If My_Block_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Block is Broken "
                        End If
                    End If
                Case "AECCCOGOXYZ"
                    If My_AeccCogo_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason &= " || Item Cogo is nothing. "
                    Else
                        If My_AeccCogo_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Cogo is Broken"
                        End If
                    End If
                Case "TEXTXYZ"
                    If My_Text_XYZ Is Nothing Then
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason &= " || Item Text is nothing. "
                    Else
                        If My_Text_XYZ.IsBroken Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Text is Broken"
                        End If
                    End If
            End Select
            Return _IsRelationshipBroken
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' UpdateKey and ItemHandle return an empty string for an unknown type instead of throwing,
    ''' unlike X, y and Text.
    ''' </summary>
    Public ReadOnly Property UpdateKey() As String
        Get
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
    Public ReadOnly Property ItemHandle() As String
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
    ''' For an unknown type, the getter returns 0 and the setter does nothing.
    ''' </summary>
    Public Property Angle() As Double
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
        Set(ByVal value As Double)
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
    ''' Reading IsBroken here can append new reasons just before they are printed. The item's own
    ''' description is indented four more spaces, so Indent 2 gives the item an indent of 6.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim DescriptionString As String = ""
        Dim IndentString As String = Spaces(Indent)
        Dim IndentPlus As Integer = Indent + 4

        DescriptionString &= IndentString & "Updated Text Item: " & vbNewLine
        If IsBroken = True Then DescriptionString &= IndentString & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then DescriptionString &= My_Block_XYZ.ToDescription(IndentPlus)
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then DescriptionString &= My_AeccCogo_XYZ.ToDescription(IndentPlus)
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then DescriptionString &= My_Text_XYZ.ToDescription(IndentPlus)
            Case Else
                ' This message carries no indent or line break.
                DescriptionString &= "Reference Item has invalid xml"
        End Select

        Return DescriptionString
    End Function
    ''' <summary>
    ''' Prefixes the active item's text form with Update=, so a text item yields Update= followed by
    ''' the Text_XYZ string.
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
    ''' The buffer starts with an update type string entry naming the kind, followed by the item's
    ''' own buffer appended through ceResultBuffer.AddResultBufferToResult.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim ResultList As New ResultBuffer

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(ResultList, "update type", "BLOCKXYZ")
                ceResultBuffer.AddResultBufferToResult(ResultList, My_Block_XYZ.ToList)
                Return ResultList
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(ResultList, "update type", "AECCCOGOXYZ")
                ceResultBuffer.AddResultBufferToResult(ResultList, My_AeccCogo_XYZ.ToList)
                Return ResultList
            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(ResultList, "update type", "TEXTXYZ")
                ceResultBuffer.AddResultBufferToResult(ResultList, My_Text_XYZ.ToList)
                Return ResultList
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function
    ''' <summary>
    ''' Forwards deletion to the active item only; this wrapper's item field, type and broken state
    ''' are left as they were.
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
