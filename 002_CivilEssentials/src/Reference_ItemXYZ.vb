' Wraps one reference point of a relationship and exposes its X, Y and Z, status and descriptions
' through one interface. The point can come from a block, a COGO point, a text object, a profile
' station, a feature line station or a surface location. Each instance holds a type string and at
' most one matching wrapper object, and every public member switches on the upper-cased type and
' forwards to that wrapper. Instances are either rebuilt from a stored XML node or created from a
' live drawing object; in the second case CreateXMLDefinition builds XML in the shape the XML
' constructor reads back. Problems found while loading or checking are kept as a sticky broken
' flag with an accumulated reason text.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Friend Class Reference_ItemXYZ
    ''' <summary>
    ''' Once set True this is never cleared, and IsBroken only re-checks the wrapped object while it
    ''' is still False.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' The reason text grows by appending ' || '-prefixed segments, so several problems can be
    ''' reported together in one string.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' For XML-loaded items this is the node passed in; for items built from drawing objects it is
    ''' the REFERENCE_ITEM element made by CreateXMLDefinition.
    ''' </summary>
    Private XMLDefinition As Xml.XmlNode
    ''' <summary>
    ''' The type key is compared upper-cased everywhere and selects which of the wrapper fields
    ''' below is in use.
    ''' </summary>
    Private Reference_Item_Type As String
    Private Reference_Item_Node As Xml.XmlNode

    ''' <summary>
    ''' Only one of these wrappers is set, matching Reference_Item_Type; the others stay Nothing.
    ''' </summary>
    Private My_ReferenceSurface_XYZ As Reference_Surface
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Private My_Update_Profile_Station As Update_Profile_Station
    Private My_FeatureLine_XYZ As FeatureLine_XYZ
    ''' <summary>
    ''' Surface items keep the picked 2D point here, so X and Y come from it while Z comes from the
    ''' surface wrapper's Elevation.
    ''' </summary>
    Private My_Surface_Point As Point2d

#Region "Constructors"
    ''' <summary>
    ''' Reads the type from the REFERENCE_ITEM_TYPE child and the wrapped object's definition from
    ''' the first child of REFERENCE_ITEM_OBJECT, both relative to the node passed in.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As Xml.XmlNode)
        XMLDefinition = XMLInfo

        ' These reads sit outside the Try, so a node missing either child element throws a
        ' NullReferenceException from the constructor instead of marking the item broken.
        Dim MyTypeNode As Xml.XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = MyTypeNode.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        Reference_Item_Node = Reference_Item_Node.FirstChild

        Try
            ' There is no SURFACEXYZ branch here, so a stored surface item goes to Case Else, is
            ' marked broken, and its surface wrapper stays Nothing.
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
                    ' The wrapper fields all stay Nothing, so X, Y and Z return 0 for this unknown
                    ' type.
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " & Reference_Item_Type.ToUpper
            End Select
        Catch
            ' An exception from a wrapper constructor leaves that wrapper Nothing; the flag lets
            ' IsBroken report it, but X, Y and Z would then dereference Nothing.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Unable to create Reference Object of type : " & Reference_Item_Type.ToUpper & vbNewLine
        End Try
    End Sub
    ''' <summary>
    ''' The drawing-object constructors share one order: set the type key, build the wrapper, then
    ''' call CreateXMLDefinition, which switches on that key and reads the wrapper's XML, so both
    ''' must already be set.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, ByVal NewElevationMethod As String)
        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccSurface, ByVal New2dPoint As Point2d, ByVal NewElevationMethod As String)
        Reference_Item_Type = "SURFACEXYZ"
        My_Surface_Point = New2dPoint
        ' The surface wrapper receives the point's X and Y separately; the Point2d is also kept so
        ' the X and Y properties need no call into the wrapper.
        My_ReferenceSurface_XYZ = New Reference_Surface(NewAeccCogo, New2dPoint.X, New2dPoint.Y)
        Reference_Item_Node = My_ReferenceSurface_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewBlock As AcadBlockReference)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewBlock As AcadBlockReference, ByVal NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
    Public Sub New(ByVal NewText As AcadText, ByVal NewAttributeName As String)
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
    Public Sub New(ByVal TheFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal TheStation As Double)
        Reference_Item_Type = "FEATURELINEXYZ"
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureLine, TheStation)
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition
        CreateXMLDefinition()
    End Sub
#End Region
    ''' <summary>
    ''' Builds a REFERENCE_ITEM element holding a REFERENCE_ITEM_TYPE text node and a
    ''' REFERENCE_ITEM_OBJECT node that wraps the wrapper's XML, the same shape the XML constructor
    ''' reads back.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New Xml.XmlDocument
        Dim NewNode As Xml.XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM")
        Dim NewTypeNode As Xml.XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim NewXYZNode As Xml.XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_OBJECT")
        NewTypeNode.InnerText = Reference_Item_Type

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Setting InnerXml parses the wrapper's OuterXml into this new document, so the
                ' stored definition is a separate copy rather than the wrapper's own node.
                NewXYZNode.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                NewXYZNode.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                NewXYZNode.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                NewXYZNode.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                NewXYZNode.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml
            Case "SURFACEXYZ"
                NewXYZNode.InnerXml = My_ReferenceSurface_XYZ.XMLNodeDefinition.OuterXml
            Case Else
                ' An unknown type leaves XMLDefinition as it was and nothing is appended.
                Exit Sub
        End Select
        XMLDoc.AppendChild(NewNode)
        NewNode.AppendChild(NewTypeNode)
        NewNode.AppendChild(NewXYZNode)
        ' Reference_Item_Node still points at the wrapper's own node, not at the copy inside this
        ' element.
        XMLDefinition = NewNode
    End Sub
#Region "XYZ Functions"
    ''' <summary>
    ''' Each coordinate property forwards to the wrapper chosen by the type key and returns 0 for an
    ''' unknown type.
    ''' </summary>
    Public ReadOnly Property X() As Double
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
                Case "SURFACEXYZ"
                    Return My_Surface_Point.X
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property y() As Double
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
                    Return My_FeatureLine_XYZ.Y
                Case "SURFACEXYZ"
                    Return My_Surface_Point.Y
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property Z() As Double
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
                Case "SURFACEXYZ"
                    ' For surface items Z is the surface wrapper's Elevation, while X and Y come
                    ' from the stored point.
                    Return My_ReferenceSurface_XYZ.Elevation
                Case Else
                    Return 0
            End Select
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Checks lazily: each call while the flag is False asks the wrapper's own IsBroken, and the
    ''' first failure sets the flag and appends one reason, after which later calls return True
    ''' without checking again.
    ''' </summary>
    Public ReadOnly Property IsBroken() As Boolean
        Get
            If _IsRelationshipBroken = False Then
                'Ok, ignore the current definition.  Do a loose veri check here.
                Select Case Reference_Item_Type.ToUpper
                    Case "BLOCKXYZ"
                        If Not My_Block_XYZ Is Nothing Then
                            If My_Block_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is nothing. "
                        End If
                    Case "AECCCOGOXYZ"
                        If Not My_AeccCogo_XYZ Is Nothing Then
                            If My_AeccCogo_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is nothing. "
                        End If
                    Case "TEXTXYZ"
                        If Not My_Text_XYZ Is Nothing Then
                            If My_Text_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is nothing. "
                        End If
                    Case "PROFILESTATION"
                        If Not My_Update_Profile_Station Is Nothing Then
                            If My_Update_Profile_Station.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Profile is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Profile is nothing. "
                        End If
                    Case "FEATURELINEXYZ"
                        If Not My_FeatureLine_XYZ Is Nothing Then
                            If My_FeatureLine_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Featureline is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Featureline is nothing. "
                        End If
                    ' SURFACEXYZ and unknown types are not checked here; an unknown type loaded
                    ' from XML was already flagged by the constructor.
                    Case Else
                End Select
            End If
            Return _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition() As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' Returns the wrapper's handle, or an empty string when the wrapper is Nothing or the type is
    ''' unknown.
    ''' </summary>
    Public ReadOnly Property ItemHandle() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    If Not My_Block_XYZ Is Nothing Then Return My_Block_XYZ.ItemHandle
                Case "AECCCOGOXYZ"
                    If Not My_AeccCogo_XYZ Is Nothing Then Return My_AeccCogo_XYZ.ItemHandle
                Case "TEXTXYZ"
                    If Not My_Text_XYZ Is Nothing Then Return My_Text_XYZ.ItemHandle
                Case "PROFILESTATION"
                    If Not My_Update_Profile_Station Is Nothing Then Return My_Update_Profile_Station.ItemHandle
                Case "FEATURELINEXYZ"
                    If Not My_FeatureLine_XYZ Is Nothing Then Return My_FeatureLine_XYZ.ItemHandle
                Case "SURFACEXYZ"
                    ' Unlike the other cases this one has no Nothing check before reading the
                    ' handle.
                    Return My_ReferenceSurface_XYZ.ItemHandle
                Case Else
            End Select
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Builds multi-line text: a header line and an optional broken reason at the given indent,
    ''' then the wrapper's own description indented four more, so Indent 2 passes 6 to the wrapper.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim MyString As String = ""
        Dim MySpaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4

        MyString &= MySpaces & "Reference Item" & vbNewLine
        ' Reading IsBroken here can itself set the broken flag and extend the reason just before
        ' it is printed.
        If IsBroken Then
            MyString &= MySpaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        End If

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If Not My_Block_XYZ Is Nothing Then MyString &= My_Block_XYZ.ToDescription(NewIndent)
            Case "AECCCOGOXYZ"
                If Not My_AeccCogo_XYZ Is Nothing Then MyString &= My_AeccCogo_XYZ.ToDescription(NewIndent)
            Case "TEXTXYZ"
                If Not My_Text_XYZ Is Nothing Then MyString &= My_Text_XYZ.ToDescription(NewIndent)
            Case "PROFILESTATION"
                If Not My_Update_Profile_Station Is Nothing Then MyString &= My_Update_Profile_Station.ToDescription(NewIndent)
            Case "FEATURELINEXYZ"
                If Not My_FeatureLine_XYZ Is Nothing Then MyString &= My_FeatureLine_XYZ.ToDescription(NewIndent)
            Case "SURFACEXYZ"
                MyString &= My_ReferenceSurface_XYZ.ToDescription(NewIndent)
            Case Else
                ' An unknown type reaches here only after the header lines were built, and that
                ' text is discarded with the exception.
                Throw New ArgumentException("Invalid XML Definition")
        End Select
        Return MyString
    End Function
    ''' <summary>
    ''' Yields 'Reference=' followed by the wrapper's text, or just 'Reference=' when the wrapper is
    ''' Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                Return "Reference=" & If(My_Block_XYZ Is Nothing, "", My_Block_XYZ.ToString)
            Case "AECCCOGOXYZ"
                Return "Reference=" & If(My_AeccCogo_XYZ Is Nothing, "", My_AeccCogo_XYZ.ToString)
            Case "TEXTXYZ"
                Return "Reference=" & If(My_Text_XYZ Is Nothing, "", My_Text_XYZ.ToString)
            Case "PROFILESTATION"
                Return "Reference=" & If(My_Update_Profile_Station Is Nothing, "", My_Update_Profile_Station.ToString)
            Case "FEATURELINEXYZ"
                Return "Reference=" & If(My_FeatureLine_XYZ Is Nothing, "", My_FeatureLine_XYZ.ToString)
            Case "SURFACEXYZ"
                Return "Reference=" & My_ReferenceSurface_XYZ.ToString
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function
    ''' <summary>
    ''' Returns a "reference type" pair first, then the child's own list. The type string in the
    ''' pair is always one of the six known types. A type that is not listed throws.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        ' The wrapper's list is appended after the type pair only when the wrapper exists, so a
        ' failed XML load still yields the pair alone.
        Dim RetBuff As New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RetBuff, My_Block_XYZ.ToList)
                Return RetBuff
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RetBuff, My_AeccCogo_XYZ.ToList)
                Return RetBuff
            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RetBuff, My_Text_XYZ.ToList)
                Return RetBuff
            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RetBuff, My_Update_Profile_Station.ToList)
                Return RetBuff
            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RetBuff, My_FeatureLine_XYZ.ToList)
                Return RetBuff
            Case "SURFACEXYZ"
                ceResultBuffer.AddStringToResult(RetBuff, "reference type", "SURFACEXYZ")
                ' The surface case appends the wrapper's list without a Nothing check.
                ceResultBuffer.AddResultBufferToResult(RetBuff, My_ReferenceSurface_XYZ.ToList)
                Return RetBuff
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function
End Class
