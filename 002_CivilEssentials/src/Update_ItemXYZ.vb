' Wraps exactly one reference object, which is a block, an AECC cogo point, text, a profile
' station or a feature line, selected by a type string. It forwards coordinate, dirty, broken,
' key, handle, description, list and delete requests to whichever one field holds that object. It
' is built either from a stored UPDATE_ITEM XML node, which it parses, or from a live drawing
' object, in which case it builds that XML itself from the child's own XML. Every member branches
' on Reference_Item_Type upper-cased, so the type string and the populated field must agree.
' Failure is recorded in a broken flag and a reason string: the constructor sets them, and
' IsBroken can set them later.
Imports System.Xml
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Class Update_ItemXYZ

    'MEMBER VARIABLES :
    Private _IsRelationshipBroken As Boolean ' _IsRelationshipBroken IS TRUE IF THE RELATIONSHIP IS BROKEN (i.e. REFERENCE OBJECT CANNOT BE CREATED). THIS CAN HAPPEN IF THE REFERENCE ITEM IS DELETED.
    ''' <summary>
    ''' Reasons are appended, never replaced, each prefixed with " || ", so several failures read as
    ''' one chain, e.g. " || Unable to create Reference Object of type : BLOCKXYZ". ToDescription
    ''' prints this text when the item is broken.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' Holds either the node passed to the XML constructor or the UPDATE_ITEM root element built by
    ''' CreateXMLDefinition; XMLNodeDefinition returns it as is.
    ''' </summary>
    Dim XMLDefinition As XmlNode

    'MEMBER VARIABLES FOR REFERENCE OBJECT
    Private Reference_Item_Type As String 'TYPE OF REFERENCE ITEM (Block/Profile/Cogo) (FOR THE MOD ITEM)
    ''' <summary>
    ''' In the XML constructor this is the first child of REFERENCE_ITEM_OBJECT; in the object
    ''' constructors it is the child's own XMLNodeDefinition.
    ''' </summary>
    Private Reference_Item_Node As XmlNode 'XML DEFINITION OF THE MOD ITEM REFERENCE OBJECT.  USED TO CREATE THE REFERENCE OBJECT.
    ''' <summary>
    ''' Of these five fields, at most the one matching Reference_Item_Type is ever assigned; the
    ''' rest stay Nothing, which is why later members test for Nothing before forwarding.
    ''' </summary>
    Private My_AeccCogo_XYZ As AeccCogo_XYZ 'REFERENCE OBJECT TO THE AECCCOGO (FOR THE MOD ITEM)
    Private My_Block_XYZ As Block_XYZ 'REFERENCE OBJECT TO THE BLOCK (FOR THE MOD ITEM)
    Private My_Text_XYZ As Text_XYZ 'REFERENCE OBJECT TO THE TEXT (FOR THE MOD ITEM)
    Private My_Update_Profile_Station As Update_Profile_Station 'REFERENCE OBJECT TO THE PROFILE (FOR THE MOD ITEM)
    Private My_FeatureLine_XYZ As FeatureLine_XYZ 'REFERENCE OBJECT TO THE FEATURELINE (FOR THE MOD ITEM)

    'CONSTRUCTOR
    '----------------------------------------------------------------------
    'XMLDEFINITION MUST BE:
    '<UPDATE_ITEM><REFERENCE_ITEM_TYPE></REFERENCE_ITEM_TYPE><REFERENCE_ITEM_OBJECT></REFERENCE_ITEM_OBJECT></UPDATE_ITEM>
    'AND THE REF MUST BE THE XML FOR THE BLOCK/COGO/TEXT/PROFILE/FEATURELINE
    Public Sub New(ByVal XMLInfo As XmlNode)
        ' Stored before any parsing, so XMLNodeDefinition returns the caller's node even if the
        ' reference object below fails to build.
        XMLDefinition = XMLInfo

        'GET INFO ABOUT THE REF
        Dim reference_item_type_Node As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = reference_item_type_Node.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' The child's XML is the first node inside REFERENCE_ITEM_OBJECT; an empty element gives
        ' Nothing here, which is handed to the child constructor inside the Try.
        Reference_Item_Node = Reference_Item_Node.FirstChild 'FOR THE ITEM REFERENCE OBJECT, JUST CREATE WITH THE INNERXML OF THE REFERENCE_ITEM_OBJECT
        Try
            ' Upper-casing makes the type match case-insensitive; only one child field is created,
            ' matching the type.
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

                Case Else
                    ' No child is created for an unrecognised type, so UpdateKey, ItemHandle and
                    ' ToString fall back to "" or "Error", while X, Y, Z and IsDirty throw
                    ' ArgumentException.
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason &= " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " & Reference_Item_Type.ToUpper

            End Select

        Catch
            ' Any exception from a child constructor is swallowed here; the child field stays
            ' Nothing, and because the flag is already True, IsBroken returns at once without
            ' adding a "nothing" reason.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Unable to create Reference Object of type : " & Reference_Item_Type.ToUpper
        End Try

    End Sub


    'CONSTRUCTOR FOR COGO POINT
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, ByVal NewElevationMethod As String)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "AECCCOGOXYZ"

        'SETUP THE ITEM
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition


        'XML DEFINITION
        CreateXMLDefinition()

    End Sub
    'CONSTRUCTOR FOR BLOCK
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "BLOCKXYZ"

        'SETUP THE ITEM
        My_Block_XYZ = New Block_XYZ(NewBlock)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        'XML DEFINITION
        CreateXMLDefinition()

    End Sub
    'CONSTRUCTOR FOR BLOCK ATTRIBUTE
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "BLOCKXYZ"

        'SETUP THE ITEM
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        'XML DEFINITION
        CreateXMLDefinition()

    End Sub

    'CONSTRUCTOR FOR TEXT_XYZ
    Public Sub New(ByVal NewText As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewAttributeName As String)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "TEXTXYZ"

        'SETUP THE ITEM
        My_Text_XYZ = New Text_XYZ(NewText, NewAttributeName)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition

        'XML DEFINITION
        CreateXMLDefinition()

    End Sub

    'CONSTRUCTOR FOR PROFILE STATION
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal TheStation As Double)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "PROFILESTATION"

        'SETUP THE ITEM
        My_Update_Profile_Station = New Update_Profile_Station(TheProfile, TheStation)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_Update_Profile_Station.XMLNodeDefinition

        'XML DEFINITION
        CreateXMLDefinition()

    End Sub
    'CONSTRUCTOR FOR FEATURELINE STATION
    Public Sub New(ByVal TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal TheStation As Double)

        'SET REFERENCE ITEM TYPE
        Reference_Item_Type = "FEATURELINEXYZ"

        'SETUP THE ITEM
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureline, TheStation)
        'ADD XML TO MOD OBJECT
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition

        'XML DEFINITION
        CreateXMLDefinition()

    End Sub

    'THIS SUB CREATES THE XML DEFINITION OF THE OBJECT
    Private Sub CreateXMLDefinition()

        ' Despite its name this is the owning XmlDocument; every element below is created by it so
        ' they can be appended to each other.
        Dim XMLNode As XmlDocument = New XmlDocument
        Const RootNodeName As String = "UPDATE_ITEM"

        Dim RootXMLNode As XmlElement = XMLNode.CreateElement(RootNodeName)
        Dim ItemType As XmlElement = XMLNode.CreateElement("REFERENCE_ITEM_TYPE")
        Dim ItemObject As XmlElement = XMLNode.CreateElement("REFERENCE_ITEM_OBJECT")

        'GET XML DEFINITION OF ITEM
        ItemType.InnerText = Reference_Item_Type

        ' Only the object constructors call this, and each sets one of the five names first, so
        ' the Case Else branch is not reached from them; if it were, XMLDefinition would stay
        ' unset.
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Copying through OuterXml into InnerXml re-parses the child's XML as text inside
                ' this document, so the child's node, which belongs to a different document, is
                ' never appended directly.
                ItemObject.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                ItemObject.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                ItemObject.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                ItemObject.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                ItemObject.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason &= " || Unable to create XML Definition "
                Exit Sub
        End Select

        ' Produces
        ' <UPDATE_ITEM><REFERENCE_ITEM_TYPE>BLOCKXYZ</REFERENCE_ITEM_TYPE><REFERENCE_ITEM_OBJECT>child
        ' xml</REFERENCE_ITEM_OBJECT></UPDATE_ITEM>, the same shape the XML constructor reads
        ' back.
        XMLNode.AppendChild(RootXMLNode)
        RootXMLNode.AppendChild(ItemType)
        RootXMLNode.AppendChild(ItemObject)

        ' The root element is kept rather than the document, so passing it to New(XmlNode) lets
        ' the relative paths "REFERENCE_ITEM_TYPE" and "REFERENCE_ITEM_OBJECT" find its direct
        ' children.
        XMLDefinition = RootXMLNode

    End Sub
    'PROPERTY ISDIRTY
    Public ReadOnly Property IsDirty() As Boolean

        Get
            ' Forwards to the child; an unknown type throws ArgumentException, and a child left
            ' Nothing by a failed XML construction raises a null reference instead.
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

    'PROPERTY X
    Public Property X() As Double
        'MAKES PROPERTY READABLE:
        Get
            ' X, Y and Z share this dispatch: read from and write to the child for the current
            ' type, with no null check, so a broken item built from XML throws on any coordinate
            ' access.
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

        'MAKES PROPERTY WRITEABLE
        Set(ByVal value As Double)

            ' The write goes straight to the child; what the child does with it is up to that
            ' class.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.X = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.X = value
                Case "TEXTXYZ"
                    My_Text_XYZ.X = value
                Case "PROFILESTATION"
                    My_Update_Profile_Station.X = value
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.X = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select

        End Set
    End Property

    'PROPERTY Y
    Public Property y() As Double
        'MAKES PROPERTY READABLE:
        Get
            ' Named lower-case y, but Visual Basic is case-insensitive, so callers may write .Y.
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
                    Return My_FeatureLine_XYZ.Y
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get

        'MAKES PROPERTY WRITEABLE
        Set(ByVal value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Y = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Y = value
                Case "TEXTXYZ"
                    My_Text_XYZ.Y = value
                Case "PROFILESTATION"
                    My_Update_Profile_Station.Y = value
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.Y = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select

        End Set
    End Property

    'PROPERTY Z
    Public Property Z() As Double
        'MAKES PROPERTY READABLE:
        Get
            ' Same forwarding as X and Y, for the third coordinate.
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

        'MAKES PROPERTY WRITEABLE
        Set(ByVal value As Double)
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    My_Block_XYZ.Z = value
                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ.Z = value
                Case "TEXTXYZ"
                    My_Text_XYZ.Z = value
                Case "PROFILESTATION"
                    My_Update_Profile_Station.Z = value
                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ.Z = value
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select

        End Set
    End Property

    ''' <summary>
    ''' The flag latches: once True it stays True and children are no longer queried, so each reason
    ''' is appended at most once; while False, every call re-asks the child, so a reference that
    ''' breaks later flips it.
    ''' </summary>
    Public ReadOnly Property IsBroken() As Boolean
        Get
            If Not _IsRelationshipBroken Then
                Select Case Reference_Item_Type.ToUpper
                    Case "BLOCKXYZ"

                        ' A child field that is Nothing under a valid type counts as broken in its
                        ' own right, with a distinct "is nothing" reason.
                        If Me.My_Block_XYZ IsNot Nothing Then
                            If Me.My_Block_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Block is nothing. "
                        End If
                    Case "AECCCOGOXYZ"
                        If Me.My_AeccCogo_XYZ IsNot Nothing Then
                            If Me.My_AeccCogo_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Cogo is nothing. "
                        End If
                    Case "TEXTXYZ"
                        If Me.My_Text_XYZ IsNot Nothing Then
                            If Me.My_Text_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Text is nothing. "
                        End If
                    Case "PROFILESTATION"
                        If Me.My_Update_Profile_Station IsNot Nothing Then
                            If Me.My_Update_Profile_Station.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Profile is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Profile is nothing. "
                        End If
                    Case "FEATURELINEXYZ"
                        If Me.My_FeatureLine_XYZ IsNot Nothing Then
                            If Me.My_FeatureLine_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason &= " || Item Featureline is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason &= " || Item Featureline is nothing. "
                        End If
                End Select
            End If
            ' An unrecognised type matches no case above and simply returns the flag, which the
            ' XML constructor already set to True for that type.
            Return _IsRelationshipBroken
        End Get
    End Property
    'XMLNODEDEFINITION PROPERTY
    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            ' Returns the constructor's input node, the root built by CreateXMLDefinition, or
            ' Nothing if that method left early.
            Return XMLDefinition
        End Get
    End Property

    'RETURNS THE UPDATEKEY OF THE ITEM
    Public ReadOnly Property UpdateKey() As String
        Get
            ' Unlike the coordinate properties this never throws: a missing child or an unknown
            ' type both yield "".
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
    ''' Same fallback as UpdateKey: "" when the child is missing or the type is unrecognised,
    ''' otherwise the child's handle.
    ''' </summary>
    Public ReadOnly Property ItemHandle As String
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
    ''' Builds a multi-line description: a header at Indent, then the child's own description at
    ''' Indent + 4; e.g. Indent 2 gives the header prefix Spaces(2) and the child NewIndent 6.
    ''' </summary>
    Public Function ToDescription(Indent As Integer) As String
        Dim OutString As String = ""
        Dim SpaceString As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4
        OutString &= SpaceString & "Updated Item: " & vbNewLine

        ' Calling IsBroken here, rather than reading the flag, can itself detect a newly broken
        ' child and append to the reason before it is printed.
        If Me.IsBroken Then
            OutString &= SpaceString & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then OutString &= My_Block_XYZ.ToDescription(NewIndent)
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then OutString &= My_AeccCogo_XYZ.ToDescription(NewIndent)
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then OutString &= My_Text_XYZ.ToDescription(NewIndent)
            Case "PROFILESTATION"
                If My_Update_Profile_Station IsNot Nothing Then OutString &= My_Update_Profile_Station.ToDescription(NewIndent)
            Case "FEATURELINEXYZ"
                If My_FeatureLine_XYZ IsNot Nothing Then OutString &= My_FeatureLine_XYZ.ToDescription(NewIndent)

            Case Else
                ' Appended with no indent and no newline, unlike the header lines.
                OutString &= "Reference Item has invalid xml"
        End Select

        Return OutString
    End Function
    'TOSTRING FUNCTION
    Public Overrides Function ToString() As String
        ' Gives "Update=" followed by the child's text, "Update=" alone if the child is missing,
        ' and "Error" for an unrecognised type.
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
    ''' Builds an AutoCAD ResultBuffer whose first pair is "update type" with the canonical
    ''' upper-case name, not the stored casing, followed by the child's own list when a child
    ''' exists.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim OutResult As New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' The type entry is added before the child's list, so it is written even when the
                ' child is Nothing.
                ceResultBuffer.AddStringToResult(OutResult, "update type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(OutResult, My_Block_XYZ.ToList)

                Return OutResult

            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(OutResult, "update type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(OutResult, My_AeccCogo_XYZ.ToList)

                Return OutResult

            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(OutResult, "update type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(OutResult, My_Text_XYZ.ToList)

                Return OutResult

            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(OutResult, "update type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(OutResult, My_Update_Profile_Station.ToList)

                Return OutResult

            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(OutResult, "update type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(OutResult, My_FeatureLine_XYZ.ToList)

                Return OutResult
            Case Else
                ' An unrecognised type returns Nothing rather than an empty buffer, so callers
                ' must check before using the result.
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Asks the child to delete itself; a missing child or an unknown type makes this a no-op, and
    ''' neither the fields nor the broken flag are reset afterwards.
    ''' </summary>
    Public Sub Delete()
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then My_Block_XYZ.Delete()
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then My_AeccCogo_XYZ.Delete()
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then My_Text_XYZ.Delete()
            Case "PROFILESTATION"
                If My_Update_Profile_Station IsNot Nothing Then My_Update_Profile_Station.Delete()
            Case "FEATURELINEXYZ"
                If My_FeatureLine_XYZ IsNot Nothing Then My_FeatureLine_XYZ.Delete()
        End Select
    End Sub

End Class
