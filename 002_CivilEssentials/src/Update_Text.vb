''' <summary>
''' Wraps one positioned text item, which is a block attribute, a Civil 3D COGO point or a plain
''' text entity, and exposes its X, Y, text, angle, key and handle through one interface.
''' Reference_Item_Type picks the kind. Each member dispatches on its upper-cased value to whichever
''' of My_Block_XYZ, My_AeccCogo_XYZ or My_Text_XYZ was built. The saved form is a REFERENCE_ITEM
''' node that holds REFERENCE_ITEM_TYPE and a REFERENCE_ITEM_OBJECT whose first child is the wrapped
''' item's own XML; the object constructors write this form and the XML constructor reads it. Broken
''' state, once set, stays set, and its reasons accumulate in one string.
''' </summary>
Friend Class Update_Text
    '==== Private Members
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As System.Xml.XmlNode
    ''' <summary>
    ''' The type is stored as given and upper-cased at each comparison, so "textxyz" from XML
    ''' dispatches the same way as "TEXTXYZ".
    ''' </summary>
    Private Reference_Item_Type As String
    Private Reference_Item_Node As System.Xml.XmlNode
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Sub New(ByVal XMLInfo As System.Xml.XmlNode)
        XMLDefinition = XMLInfo
        ' The type and object lookups sit outside the Try. A definition missing either node
        ' therefore raises to the caller rather than marking the item broken.
        Dim NodeRITX As System.Xml.XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = NodeRITX.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' The wrapped item's definition is the first child of REFERENCE_ITEM_OBJECT, which is
        ' where CreateXMLDefinition places it.
        Reference_Item_Node = Reference_Item_Node.FirstChild
        Try
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    My_Block_XYZ = New Block_XYZ(Reference_Item_Node)
                Case Is = "AECCCOGOXYZ"
                    My_AeccCogo_XYZ = New AeccCogo_XYZ(Reference_Item_Node)
                Case Is = "TEXTXYZ"
                    My_Text_XYZ = New Text_XYZ(Reference_Item_Node)
                ' An unknown type throws here and is caught just below, so it ends as a broken
                ' item. For example, type "polyline" gives the reason " || Could not create item:
                ' POLYLINE".
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        Catch
            ' A failure inside a child constructor also lands here and leaves that child as
            ' Nothing, which IsBroken later reports.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Could not create item: " & Reference_Item_Type.ToUpper
        End Try
    End Sub
    ''' <summary>
    ''' Each object constructor sets the type first, because CreateXMLDefinition and every property
    ''' dispatch on it. It then builds the saved XML from the child's own definition.
    ''' </summary>
    Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint)
        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, "RAW_DESC")
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Sub New(ByVal NewText As Autodesk.AutoCAD.Interop.Common.AcadText)
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, "TEXT")
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Private Sub CreateXMLDefinition()
        Dim NewXMLDoc As New System.Xml.XmlDocument
        Dim NewXMLMasterNode As System.Xml.XmlElement = NewXMLDoc.CreateElement("REFERENCE_ITEM")
        Dim NewXMLReferenceNode As System.Xml.XmlElement = NewXMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim NewXMLReferenceObject As System.Xml.XmlElement = NewXMLDoc.CreateElement("REFERENCE_ITEM_OBJECT")
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Assigning the child's OuterXml to InnerXml parses it into nodes owned by this
                ' new document, so the result shares no nodes with the child's XML.
                NewXMLReferenceObject.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                NewXMLReferenceObject.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                NewXMLReferenceObject.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            ' Each object constructor sets one of the listed types. For any other value, this
            ' branch marks the item broken and leaves XMLDefinition unchanged.
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Could not create XML Definition "
                Exit Sub
        End Select
        NewXMLReferenceNode.InnerText = Reference_Item_Type
        NewXMLDoc.AppendChild(NewXMLMasterNode)
        NewXMLMasterNode.AppendChild(NewXMLReferenceNode)
        NewXMLMasterNode.AppendChild(NewXMLReferenceObject)
        XMLDefinition = NewXMLMasterNode
    End Sub
    ''' <summary>
    ''' X, y and Text read and write through to the wrapped child. An unrecognised type throws
    ''' ArgumentException instead of returning a default, so check IsBroken before using them on an
    ''' item loaded from XML.
    ''' </summary>
    Property X As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.X
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.X
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.X
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    My_Block_XYZ.X = value
                Case Is = "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.X = value
                Case Is = "TEXTXYZ"
                    My_Text_XYZ.X = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    Property y As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.Y
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Y
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.Y
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    My_Block_XYZ.Y = value
                Case Is = "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Y = value
                Case Is = "TEXTXYZ"
                    My_Text_XYZ.Y = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    Property Text() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.Text
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Text
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.Text
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As String)
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    My_Block_XYZ.Text = value
                Case Is = "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Text = value
                Case Is = "TEXTXYZ"
                    My_Text_XYZ.Text = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The check runs only while the item is still sound. Once it is broken, later reads return
    ''' True without rechecking the child and without appending the reason again. A child left as
    ''' Nothing by a failed XML load counts as broken.
    ''' </summary>
    ReadOnly Property IsBroken() As Boolean
        Get
            If Not _IsRelationshipBroken Then
                ' There is no Case Else: an unknown type from XML was already marked broken by the
                ' constructor, and the object constructors always set a listed type.
                Select Case Reference_Item_Type.ToUpper
                    Case Is = "BLOCKXYZ"
                        If My_Block_XYZ IsNot Nothing Then
                            If My_Block_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Block is nothing. "
                        End If
                    Case Is = "AECCCOGOXYZ"
                        If My_AeccCogo_XYZ IsNot Nothing Then
                            If My_AeccCogo_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Cogo is nothing. "
                        End If
                    Case Is = "TEXTXYZ"
                        If My_Text_XYZ IsNot Nothing Then
                            If My_Text_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Text is nothing. "
                        End If
                End Select
            End If
            Return _IsRelationshipBroken
        End Get
    End Property
    ReadOnly Property XMLNodeDefinition() As System.Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' Unlike X, y and Text, the members UpdateKey, ItemHandle and Angle fall back to an empty
    ''' string or 0 for an unknown type, and the Angle setter then ignores the value.
    ''' </summary>
    ReadOnly Property UpdateKey() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.Key
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Key
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.Key
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ReadOnly Property ItemHandle() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.ItemHandle
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.ItemHandle
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.ItemHandle
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public Property Angle As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    Return My_Block_XYZ.Angle
                Case Is = "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Angle
                Case Is = "TEXTXYZ"
                    Return My_Text_XYZ.Angle
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case Is = "BLOCKXYZ"
                    My_Block_XYZ.Angle = value
                Case Is = "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Angle = value
                Case Is = "TEXTXYZ"
                    My_Text_XYZ.Angle = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Reads IsBroken rather than the field, so the child's state is checked and its reason
    ''' appended before the text is built. The child's description is indented four spaces further.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim OutString As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4
        OutString &= Spaces & "Updated Text Item: " & vbNewLine
        If IsBroken Then OutString &= Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        Select Case Reference_Item_Type.ToUpper
            Case Is = "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then OutString &= My_Block_XYZ.ToDescription(NewIndent)
            Case Is = "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then OutString &= My_AeccCogo_XYZ.ToDescription(NewIndent)
            Case Is = "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then OutString &= My_Text_XYZ.ToDescription(NewIndent)
            Case Else
                ' This message is appended without the indent or a line break.
                OutString &= "Reference Item has invalid xml"
        End Select
        Return OutString
    End Function
    Public Overrides Function ToString() As String
        Select Case Reference_Item_Type.ToUpper
            Case Is = "BLOCKXYZ"
                Return "Update=" & My_Block_XYZ.ToString
            Case Is = "AECCCOGOXYZ"
                Return "Update=" & My_AeccCogo_XYZ.ToString
            Case Is = "TEXTXYZ"
                Return "Update=" & My_Text_XYZ.ToString
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function
    ''' <summary>
    ''' Emits an "update type" entry that names the kind, then appends the child's own list entries
    ''' after it.
    ''' </summary>
    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim OutputResBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case Is = "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(OutputResBuf, "update type", "BLOCKXYZ")
                ceResultBuffer.AddResultBufferToResult(OutputResBuf, My_Block_XYZ.ToList)
                Return OutputResBuf
            Case Is = "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(OutputResBuf, "update type", "AECCCOGOXYZ")
                ceResultBuffer.AddResultBufferToResult(OutputResBuf, My_AeccCogo_XYZ.ToList)
                Return OutputResBuf
            Case Is = "TEXTXYZ"
                ceResultBuffer.AddStringToResult(OutputResBuf, "update type", "TEXTXYZ")
                ceResultBuffer.AddResultBufferToResult(OutputResBuf, My_Text_XYZ.ToList)
                Return OutputResBuf
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function
    ''' <summary>
    ''' Removal is done by the child. An unknown type throws ArgumentException instead of doing
    ''' nothing.
    ''' </summary>
    Public Sub Delete()
        Select Case Reference_Item_Type.ToUpper
            Case Is = "BLOCKXYZ"
                My_Block_XYZ.Delete()
            Case Is = "AECCCOGOXYZ"
                My_AeccCogo_XYZ.Delete()
            Case Is = "TEXTXYZ"
                My_Text_XYZ.Delete()
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Sub
End Class
