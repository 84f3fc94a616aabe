' Wraps one reference to a drawing item behind one interface whose X, Y and Z can be read and
' written: a block, a COGO point, a text object, a profile station or a feature line. It also
' keeps an XML description from which the item can be rebuilt. Each constructor fills at most one
' of the five wrapper fields, chosen by Reference_Item_Type. Every later property and method picks
' that same field with a Select Case on the type string and forwards the call. Items built from
' drawing objects make their XML through CreateXMLDefinition, while items built from XML keep the
' node they were given. Problems found while building from XML, or reported later by the wrapper,
' go into a latched broken flag with an accumulated reason rather than being thrown, and Option
' Compare Text makes every Select Case on the type string case-insensitive.
Option Compare Text
Imports CivilEssentials.ceResultBuffer
Imports CivilEssentials.Utilities
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk
Imports Autodesk.AutoCAD


Class Update_ItemXYZ
    ''' <summary>
    ''' Latched failure flag. It is set by the XML constructor on an unknown type or a wrapper that
    ''' failed to build, by CreateXMLDefinition on an unknown type, and by IsBroken when the wrapper
    ''' reports broken or is Nothing. Nothing in this class clears it again.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Starts empty, so each appended reason begins with the " || " separator. For example, an
    ''' unknown type CIRCLE leaves " || Type is not Block/Cogo/Text/Profile/Featureline.  It is :
    ''' CIRCLE".
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' The UPDATE_ITEM node describing this item. It is the caller's node when built from XML, or a
    ''' node in a fresh document when built from a drawing object.
    ''' </summary>
    Dim XMLDefinition As Xml.XmlNode

    ''' <summary>
    ''' Type key such as BLOCKXYZ that decides which wrapper field is live; all dispatch below
    ''' compares against it.
    ''' </summary>
    Private Reference_Item_Type As String
    ''' <summary>
    ''' The wrapper's own XML element, taken as the first child of REFERENCE_ITEM_OBJECT.
    ''' </summary>
    Private Reference_Item_Node As Xml.XmlNode
    ''' <summary>
    ''' Only the field matching Reference_Item_Type is ever assigned; the other wrapper fields stay
    ''' Nothing.
    ''' </summary>
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Private My_Update_Profile_Station As Update_Profile_Station
    Private My_FeatureLine_XYZ As FeatureLine_XYZ

    ''' <summary>
    ''' Reads the shape that CreateXMLDefinition writes: a REFERENCE_ITEM_TYPE text element, and a
    ''' REFERENCE_ITEM_OBJECT element whose first child is handed to the matching wrapper's XML
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo
        ' These lookups run before the Try, so a definition lacking either element raises an
        ' exception to the caller instead of marking the item broken.
        Dim TypeNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = TypeNode.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' Steps down from REFERENCE_ITEM_OBJECT to the wrapper element inside it; only the first
        ' child is used.
        Reference_Item_Node = Reference_Item_Node.FirstChild
        ' An exception from any wrapper constructor is caught here and becomes a broken item whose
        ' wrapper field stays Nothing.
        Try

            ' The match ignores case, so a stored type of TextXyz still reaches the TEXTXYZ case.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ = New Block_XYZ(Reference_Item_Node)
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ = New AeccCogo_XYZ(Reference_Item_Node)
                Case "TEXTXYZ"
                    My_Text_XYZ = New Text_XYZ(Reference_Item_Node)
                Case "PROFILESTATION"
                    My_Update_Profile_Station = New Update_Profile_Station(Reference_Item_Node)
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ = New FeatureLine_XYZ(Reference_Item_Node)
                ' An unrecognised type leaves every wrapper field Nothing, so later IsDirty or
                ' coordinate calls throw ArgumentException.
                Case Else
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " & Reference_Item_Type.ToUpper
            End Select

        Catch
            _IsRelationshipBroken = True
            ' The reason names the type but not the exception, which is discarded.
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Unable to create Reference Object of type : " & Reference_Item_Type.ToUpper
        End Try
    End Sub
    ''' <summary>
    ''' The drawing-object constructors set the type, build the wrapper from the live object and
    ''' then wrap the wrapper's XML. This gives XMLNodeDefinition the same shape the XML constructor
    ''' reads.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, ByVal NewElevationMethod As String)
        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    ''' <summary>
    ''' Like the single-argument block constructor, but the wrapper also receives an attribute name.
    ''' </summary>
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewText As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewAttributeName As String)
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, NewAttributeName)
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal TheStation As Double)
        Reference_Item_Type = "PROFILESTATION"
        My_Update_Profile_Station = New Update_Profile_Station(TheProfile, TheStation)
        Reference_Item_Node = My_Update_Profile_Station.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal TheStation As Double)
        Reference_Item_Type = "FEATURELINEXYZ"
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureline, TheStation)
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    ''' <summary>
    ''' Builds UPDATE_ITEM holding REFERENCE_ITEM_TYPE and REFERENCE_ITEM_OBJECT in a new
    ''' XmlDocument. It must run after the wrapper field is set, since it reads that wrapper's
    ''' XMLNodeDefinition.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim NewXMLDoc As New Xml.XmlDocument
        Dim UpdateItem As Xml.XmlElement
        Dim nodetype As Xml.XmlElement
        Dim updatenode As Xml.XmlElement
        UpdateItem = NewXMLDoc.CreateElement("UPDATE_ITEM")
        nodetype = NewXMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        updatenode = NewXMLDoc.CreateElement("REFERENCE_ITEM_OBJECT")
        ' The type text is stored exactly as held in Reference_Item_Type; every constructor that
        ' calls this method sets it in upper case.
        nodetype.InnerText = Reference_Item_Type
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Setting InnerXml from OuterXml re-parses the wrapper's markup into this
                ' document. The stored definition is therefore a copy taken now, and later changes
                ' to the wrapper's own node do not show here.
                updatenode.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                updatenode.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                updatenode.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                updatenode.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                updatenode.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml
            ' Not reached from the constructors here, which always set a known type. If reached,
            ' XMLDefinition keeps its previous value.
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Unable to create XML Definition "
                Exit Sub
        End Select
        NewXMLDoc.AppendChild(UpdateItem)
        UpdateItem.AppendChild(nodetype)
        UpdateItem.AppendChild(updatenode)
        XMLDefinition = UpdateItem
    End Sub
    ''' <summary>
    ''' Forwards to the live wrapper. Like X, y and Z, it does not test for a missing wrapper, so on
    ''' an item whose wrapper failed to build from XML, check IsBroken before calling.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.IsDirty
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.IsDirty
                Case "TEXTXYZ"
                    Return My_Text_XYZ.IsDirty
                Case "PROFILESTATION"
                    Return My_Update_Profile_Station.IsDirty
                Case "FEATURELINEXYZ"
                    Return My_FeatureLine_XYZ.IsDirty
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Getter and setter both forward to the live wrapper, and an unrecognised type throws
    ''' ArgumentException either way. Exit Property only returns, since Select Case never falls
    ''' through.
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
                Case "PROFILESTATION"
                    Return My_Update_Profile_Station.X
                Case "FEATURELINEXYZ"
                    Return My_FeatureLine_XYZ.X
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.X = value
                    Exit Property
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.X = value
                    Exit Property
                Case "TEXTXYZ"
                    My_Text_XYZ.X = value
                    Exit Property
                Case "PROFILESTATION"
                    My_Update_Profile_Station.X = value
                    Exit Property
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.X = value
                    Exit Property
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Named y, but Visual Basic names are case-insensitive, so callers may write Y; it forwards
    ''' just as X does.
    ''' </summary>
    Public Property y() As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Y
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Y
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Y
                Case "PROFILESTATION"
                    Return My_Update_Profile_Station.Y
                Case "FEATURELINEXYZ"
                    Return My_FeatureLine_XYZ.y
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Y = value
                    Exit Property
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Y = value
                    Exit Property
                Case "TEXTXYZ"
                    My_Text_XYZ.Y = value
                    Exit Property
                Case "PROFILESTATION"
                    My_Update_Profile_Station.Y = value
                    Exit Property
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.Y = value
                    Exit Property
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Same dispatch as X; what Z stands for with each kind of item is decided inside that wrapper.
    ''' </summary>
    Public Property Z() As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return My_Block_XYZ.Z
                Case "AECCCOGOXYZ"
                    Return My_AeccCogo_XYZ.Z
                Case "TEXTXYZ"
                    Return My_Text_XYZ.Z
                Case "PROFILESTATION"
                    Return My_Update_Profile_Station.Z
                Case "FEATURELINEXYZ"
                    Return My_FeatureLine_XYZ.Z
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Z = value
                    Exit Property
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Z = value
                    Exit Property
                Case "TEXTXYZ"
                    My_Text_XYZ.Z = value
                    Exit Property
                Case "PROFILESTATION"
                    My_Update_Profile_Station.Z = value
                    Exit Property
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.Z = value
                    Exit Property
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The getter has side effects. While the flag is still clear, it asks the live wrapper, and if
    ''' the wrapper reports broken or is Nothing, it latches the flag and appends a reason. Once
    ''' set, later calls return True at once, so the same reason is not appended twice.
    ''' </summary>
    Public ReadOnly Property IsBroken() As Boolean
        Get
            If _IsRelationshipBroken = False Then
                ' There is no Case Else because an unrecognised type was already flagged by the
                ' XML constructor.
                Select Case Reference_Item_Type.ToUpper
                    Case "BLOCKXYZ"
                        If My_Block_XYZ IsNot Nothing Then
                            If My_Block_XYZ.IsBroken = True Then _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is Broken "
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is nothing. "
                        End If
                    Case "AECCCOGOXYZ"
                        If My_AeccCogo_XYZ IsNot Nothing Then
                            If My_AeccCogo_XYZ.IsBroken = True Then _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is Broken"
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is nothing. "
                        End If
                    Case "TEXTXYZ"
                        If My_Text_XYZ IsNot Nothing Then
                            If My_Text_XYZ.IsBroken = True Then _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is Broken"
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is nothing. "
                        End If
                    Case "PROFILESTATION"
                        If My_Update_Profile_Station IsNot Nothing Then
                            If My_Update_Profile_Station.IsBroken = True Then _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Profile is Broken"
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Profile is nothing. "
                        End If
                    Case "FEATURELINEXYZ"
                        If My_FeatureLine_XYZ IsNot Nothing Then
                            If My_FeatureLine_XYZ.IsBroken = True Then _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Featureline is Broken"
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Featureline is nothing. "
                        End If
                End Select
            End If
            Return _IsRelationshipBroken
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored node itself rather than a copy, so a caller's edits to it change this
    ''' item's definition.
    ''' </summary>
    Public ReadOnly Property XMLNodeDefinition() As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' Returns the wrapper's Key, or an empty string when the wrapper is Nothing or the type is
    ''' unknown, so a broken item yields a string instead of an exception.
    ''' </summary>
    Public ReadOnly Property UpdateKey() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return If(My_Block_XYZ Is Nothing, "", My_Block_XYZ.Key)
                Case "AECCCOGOXYZ"
                    Return If(My_AeccCogo_XYZ Is Nothing, "", My_AeccCogo_XYZ.Key)
                Case "TEXTXYZ"
                    Return If(My_Text_XYZ Is Nothing, "", My_Text_XYZ.Key)
                Case "PROFILESTATION"
                    Return If(My_Update_Profile_Station Is Nothing, "", My_Update_Profile_Station.Key)
                Case "FEATURELINEXYZ"
                    Return If(My_FeatureLine_XYZ Is Nothing, "", My_FeatureLine_XYZ.Key)
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as UpdateKey: an empty string when the wrapper is Nothing or the type is
    ''' unknown.
    ''' </summary>
    Public ReadOnly Property ItemHandle() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Return If(My_Block_XYZ Is Nothing, "", My_Block_XYZ.ItemHandle)
                Case "AECCCOGOXYZ"
                    Return If(My_AeccCogo_XYZ Is Nothing, "", My_AeccCogo_XYZ.ItemHandle)
                Case "TEXTXYZ"
                    Return If(My_Text_XYZ Is Nothing, "", My_Text_XYZ.ItemHandle)
                Case "PROFILESTATION"
                    Return If(My_Update_Profile_Station Is Nothing, "", My_Update_Profile_Station.ItemHandle)
                Case "FEATURELINEXYZ"
                    Return If(My_FeatureLine_XYZ Is Nothing, "", My_FeatureLine_XYZ.ItemHandle)
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Builds a text block: a header line at the given indent, then a line with the accumulated
    ''' reasons if the item is broken, then the wrapper's own description at Indent + 4. For
    ''' example, an Indent of 2 describes the wrapper at 6.
    ''' </summary>
    Public Shadows Function ToDescription(ByVal Indent As Integer) As String
        Dim Descript As String = ""
        Dim currentindent As String = Relationship_Global_Functions.Spaces(Indent)
        Dim myindent As Integer = Indent + 4
        Descript = Descript & currentindent & "Updated Item: " & vbNewLine
        ' Reading IsBroken here can latch the broken state, so describing an item may change it.
        If IsBroken = True Then
            Descript = Descript & currentindent & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then Descript = Descript & My_Block_XYZ.ToDescription(myindent)
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then Descript = Descript & My_AeccCogo_XYZ.ToDescription(myindent)
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then Descript = Descript & My_Text_XYZ.ToDescription(myindent)
            Case "PROFILESTATION"
                If My_Update_Profile_Station IsNot Nothing Then Descript = Descript & My_Update_Profile_Station.ToDescription(myindent)
            Case "FEATURELINEXYZ"
                If My_FeatureLine_XYZ IsNot Nothing Then Descript = Descript & My_FeatureLine_XYZ.ToDescription(myindent)
            ' For an unknown type, this text is appended with no indent and no trailing newline.
            Case Else
                Descript = Descript & "Reference Item has invalid xml"
        End Select
        Return Descript
    End Function
    ''' <summary>
    ''' Gives "Update=" followed by the wrapper's text, just "Update=" when the wrapper is Nothing,
    ''' or "Error" for an unknown type.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                Return "Update=" & If(My_Block_XYZ Is Nothing, "", My_Block_XYZ.ToString)
            Case "AECCCOGOXYZ"
                Return "Update=" & If(My_AeccCogo_XYZ Is Nothing, "", My_AeccCogo_XYZ.ToString)
            Case "TEXTXYZ"
                Return "Update=" & If(My_Text_XYZ Is Nothing, "", My_Text_XYZ.ToString)
            Case "PROFILESTATION"
                Return "Update=" & If(My_Update_Profile_Station Is Nothing, "", My_Update_Profile_Station.ToString)
            Case "FEATURELINEXYZ"
                Return "Update=" & If(My_FeatureLine_XYZ Is Nothing, "", My_FeatureLine_XYZ.ToString)
            Case Else
                Return "Error"
        End Select
    End Function
    ''' <summary>
    ''' Returns a ResultBuffer whose first entry is the "update type" pair naming the type, followed
    ''' by the wrapper's own list when the wrapper exists. An unknown type returns Nothing, so
    ''' callers must test for it.
    ''' </summary>
    Public Shadows Function ToList() As ResultBuffer
        Dim newResultBuffer As New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(newResultBuffer, "update type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(newResultBuffer, My_Block_XYZ.ToList)
                Return newResultBuffer
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(newResultBuffer, "update type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(newResultBuffer, My_AeccCogo_XYZ.ToList)
                Return newResultBuffer
            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(newResultBuffer, "update type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(newResultBuffer, My_Text_XYZ.ToList)
                Return newResultBuffer
            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(newResultBuffer, "update type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(newResultBuffer, My_Update_Profile_Station.ToList)
                Return newResultBuffer
            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(newResultBuffer, "update type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(newResultBuffer, My_FeatureLine_XYZ.ToList)
                Return newResultBuffer
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Forwards to the wrapper's Delete, and what that removes is decided by the wrapper. An
    ''' unknown type or a missing wrapper does nothing.
    ''' </summary>
    Public Sub Delete()
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then My_Block_XYZ.Delete()
                Exit Sub
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then My_AeccCogo_XYZ.Delete()
                Exit Sub
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then My_Text_XYZ.Delete()
                Exit Sub
            Case "PROFILESTATION"
                If My_Update_Profile_Station IsNot Nothing Then My_Update_Profile_Station.Delete()
                Exit Sub
            Case "FEATURELINEXYZ"
                If My_FeatureLine_XYZ IsNot Nothing Then My_FeatureLine_XYZ.Delete()
                Exit Sub
        End Select
    End Sub



End Class
