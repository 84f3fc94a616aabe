' Links one drawing item (a block reference, COGO point, text, profile station, feature line or
' surface location) to a coordinate source, and saves and restores it as XML. An object is built
' either from a saved REFERENCE_ITEM node or from a live AutoCAD or AECC COM object. The live
' constructors first build the typed wrapper and then call CreateXMLDefinition, which copies that
' wrapper's node. Every accessor switches on the upper-cased type text, so the type string and its
' matching field are the state each member relies on. Broken status is latched in a flag, with a
' reason string that grows and that ToDescription reports.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry
Imports System
Imports System.Linq
Imports System.Runtime
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml

''' <summary>
''' Wraps exactly one of six item references, chosen by Reference_Item_Type, and saves it as a
''' REFERENCE_ITEM element holding REFERENCE_ITEM_TYPE and REFERENCE_ITEM_OBJECT. Only the field for
''' the current type is set; the others stay Nothing.
''' </summary>
Friend Class Reference_ItemXYZ


#Region "Private Variables"

    ''' <summary>
    ''' Once set True, this flag is never cleared, so a broken item stays broken for the life of the
    ''' object.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Holds the causes of breakage, each added with a leading " || " separator, so several
    ''' failures read as one joined line.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""

    ''' <summary>
    ''' Holds the REFERENCE_ITEM node. In the XML constructor it is the node passed in; in the live
    ''' constructors it is the element built by CreateXMLDefinition.
    ''' </summary>
    Private XMLDefinition As System.Xml.XmlNode

    ''' <summary>
    ''' Type text is matched with ToUpper everywhere, so a saved "BlockXYZ" selects the same case as
    ''' "BLOCKXYZ".
    ''' </summary>
    Private Reference_Item_Type As String
    ''' <summary>
    ''' Holds the wrapped object's own XML node. When loading, it is the first child under
    ''' REFERENCE_ITEM_OBJECT.
    ''' </summary>
    Private Reference_Item_Node As XmlNode

    Private My_ReferenceSurface_XYZ As Reference_Surface
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Private My_Update_Profile_Station As Update_Profile_Station
    Private My_FeatureLine_XYZ As FeatureLine_XYZ
    ''' <summary>
    ''' Keeps the 2D location for surface references, because X and Y are read from here rather than
    ''' from the surface wrapper.
    ''' </summary>
    Private My_Surface_Point As Point2d



#End Region

#Region "Constructors"
    ''' <summary>
    ''' Rebuilds the reference from saved XML. Both child lookups run outside the Try, so a missing
    ''' REFERENCE_ITEM_TYPE or REFERENCE_ITEM_OBJECT element makes the constructor throw rather than
    ''' mark the item broken.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As System.Xml.XmlNode)

        XMLDefinition = XMLInfo

        Dim TypeNode As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = TypeNode.InnerText

        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        ' Steps down to the wrapped object's own element, because each typed wrapper expects its
        ' own node and not the REFERENCE_ITEM_OBJECT container.
        Reference_Item_Node = Reference_Item_Node.FirstChild

        ' A wrapper that throws while parsing is caught here, which leaves its field Nothing;
        ' IsBroken then also reports it as nothing on a later read.
        Try
            Select Case (Reference_Item_Type.ToUpper)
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
                ' Any type text not listed above does not throw; it records the unknown
                ' upper-cased type in the reason and marks the item broken.
                Case Else
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " + Reference_Item_Type.ToUpper

            End Select
        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Unable to create Reference Object of type : " + Reference_Item_Type.ToUpper + vbCrLf
        End Try


    End Sub

    ''' <summary>
    ''' Wraps a COGO point. The elevation method string is passed through unchanged to AeccCogo_XYZ.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, ByVal NewElevationMethod As String)

        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition

        CreateXMLDefinition()

    End Sub


    ''' <summary>
    ''' Wraps a surface sampled at a 2D point. The point is stored separately, and only its X and Y
    ''' are handed to Reference_Surface.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccSurface, ByVal New2dPoint As Autodesk.AutoCAD.Geometry.Point2d, ByVal NewElevationMethod As String)

        Reference_Item_Type = "SURFACEXYZ"
        My_Surface_Point = New2dPoint
        My_ReferenceSurface_XYZ = New Reference_Surface(NewAeccCogo, New2dPoint.X, New2dPoint.Y)
        Reference_Item_Node = My_ReferenceSurface_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Wraps a block reference with no attribute name, using the Block_XYZ overload that takes only
    ''' the block.
    ''' </summary>
    Public Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)

        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        CreateXMLDefinition()

    End Sub

    ''' <summary>
    ''' Wraps a block reference together with a named attribute, which Block_XYZ receives as given.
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

    ''' <summary>
    ''' Wraps a profile at a given station; the coordinates come from Update_Profile_Station.
    ''' </summary>
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal TheStation As Double)

        Reference_Item_Type = "PROFILESTATION"
        My_Update_Profile_Station = New Update_Profile_Station(TheProfile, TheStation)
        Reference_Item_Node = My_Update_Profile_Station.XMLNodeDefinition

        CreateXMLDefinition()

    End Sub

    ''' <summary>
    ''' Wraps a feature line at a given station; the coordinates come from FeatureLine_XYZ.
    ''' </summary>
    Public Sub New(ByVal TheFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal TheStation As Double)

        Reference_Item_Type = "FEATURELINEXYZ"
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureLine, TheStation)
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition

        CreateXMLDefinition()

    End Sub

    ''' <summary>
    ''' Builds REFERENCE_ITEM &gt; (REFERENCE_ITEM_TYPE, REFERENCE_ITEM_OBJECT) in a new
    ''' XmlDocument. It must run after the typed field is set, because it reads that field's
    ''' XMLNodeDefinition.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim Element1 As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM")
        Dim Element2 As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim Element3 As XmlElement = xmlDoc.CreateElement("REFERENCE_ITEM_OBJECT")

        Element2.InnerText = Reference_Item_Type
        Select Case (Reference_Item_Type.ToUpper)
            Case "BLOCKXYZ"
                ' Assigning OuterXml to InnerXml reparses the wrapper's node as text inside this
                ' document, so the result is a copy owned by xmlDoc rather than a node moved from
                ' another document.
                Element3.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                Element3.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                Element3.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                Element3.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                Element3.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml
            Case "SURFACEXYZ"
                Element3.InnerXml = My_ReferenceSurface_XYZ.XMLNodeDefinition.OuterXml
            ' For an unrecognised type it returns before anything is appended, so XMLDefinition
            ' keeps its previous value.
            Case Else
                Exit Sub
        End Select

        xmlDoc.AppendChild(Element1)
        Element1.AppendChild(Element2)
        Element1.AppendChild(Element3)

        ' The element stays rooted in xmlDoc, so callers reading XMLNodeDefinition get a node
        ' whose OwnerDocument is that new document.
        XMLDefinition = Element1


    End Sub
#End Region

#Region "Definitions"
    ''' <summary>
    ''' Forwards to the active wrapper. A surface reference returns the stored 2D point's X, and an
    ''' unknown type returns 0.
    ''' </summary>
    ReadOnly Property X() As Double
        Get
            Select Case (Reference_Item_Type.ToUpper)
                Case "BLOCKXYZ"
                    X = My_Block_XYZ.X
                Case "AECCCOGOXYZ"
                    X = My_AeccCogo_XYZ.X
                Case "TEXTXYZ"
                    X = My_Text_XYZ.X
                Case "PROFILESTATION"
                    X = My_Update_Profile_Station.X
                Case "FEATURELINEXYZ"
                    X = My_FeatureLine_XYZ.X
                Case "SURFACEXYZ"
                    X = My_Surface_Point.X
                Case Else
                    X = 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Same dispatch as X. For example, a surface reference made at (1000.5, 2500.25) returns
    ''' 2500.25 from the stored point.
    ''' </summary>
    ReadOnly Property y() As Double
        Get
            Select Case (Reference_Item_Type.ToUpper)
                Case "BLOCKXYZ"
                    y = My_Block_XYZ.Y
                Case "AECCCOGOXYZ"
                    y = My_AeccCogo_XYZ.Y
                Case "TEXTXYZ"
                    y = My_Text_XYZ.Y
                Case "PROFILESTATION"
                    y = My_Update_Profile_Station.Y
                Case "FEATURELINEXYZ"
                    y = My_FeatureLine_XYZ.Y
                Case "SURFACEXYZ"
                    y = My_Surface_Point.Y
                Case Else
                    y = 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Z for a surface comes from Reference_Surface.Elevation, not from the stored 2D point, which
    ''' has no Z.
    ''' </summary>
    ReadOnly Property Z() As Double
        Get
            Select Case (Reference_Item_Type.ToUpper)
                Case "BLOCKXYZ"
                    Z = My_Block_XYZ.Z
                Case "AECCCOGOXYZ"
                    Z = My_AeccCogo_XYZ.Z
                Case "TEXTXYZ"
                    Z = My_Text_XYZ.Z
                Case "PROFILESTATION"
                    Z = My_Update_Profile_Station.Z
                Case "FEATURELINEXYZ"
                    Z = My_FeatureLine_XYZ.Z
                Case "SURFACEXYZ"
                    Z = My_ReferenceSurface_XYZ.Elevation
                Case Else
                    Z = 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Once the flag is set, the checks are skipped, so repeated reads do not append the same
    ''' reason again. Types without a case here return the stored flag unchanged.
    ''' </summary>
    ReadOnly Property IsBroken() As Boolean

        Get

            If _IsRelationshipBroken = True Then

            Else

                Select Case (Reference_Item_Type.ToUpper)
                    Case "BLOCKXYZ"
                        ' A missing wrapper and a wrapper that reports itself broken both latch
                        ' the flag, each with its own reason text.
                        If My_Block_XYZ IsNot Nothing Then
                            If My_Block_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Block is nothing. "
                        End If

                    Case "AECCCOGOXYZ"
                        If My_AeccCogo_XYZ IsNot Nothing Then
                            If My_AeccCogo_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Cogo is nothing. "
                        End If
                    Case "TEXTXYZ"
                        If My_Text_XYZ IsNot Nothing Then
                            If My_Text_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Text is nothing. "
                        End If
                    Case "PROFILESTATION"
                        If My_Update_Profile_Station IsNot Nothing Then
                            If My_Update_Profile_Station.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Profile is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Profile is nothing. "
                        End If
                    Case "FEATURELINEXYZ"
                        If My_FeatureLine_XYZ IsNot Nothing Then
                            If My_FeatureLine_XYZ.IsBroken Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Featureline is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason + " || Item Featureline is nothing. "
                        End If
                End Select
            End If

            IsBroken = _IsRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored REFERENCE_ITEM node as is, without building a new one.
    ''' </summary>
    ReadOnly Property XMLNodeDefinition() As XmlNode

        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property

    ''' <summary>
    ''' Yields an empty string when the wrapper for the type is Nothing or the type is unknown, so
    ''' callers can test the result for "" instead of catching errors.
    ''' </summary>
    ReadOnly Property ItemHandle() As String
        Get
            Select Case (Reference_Item_Type.ToUpper)
                Case "BLOCKXYZ"
                    If My_Block_XYZ IsNot Nothing Then
                        ItemHandle = My_Block_XYZ.ItemHandle
                    Else

                        ItemHandle = ""
                    End If
                Case "AECCCOGOXYZ"
                    If My_AeccCogo_XYZ IsNot Nothing Then
                        ItemHandle = My_AeccCogo_XYZ.ItemHandle
                    Else

                        ItemHandle = ""
                    End If

                Case "TEXTXYZ"
                    If My_Text_XYZ IsNot Nothing Then
                        ItemHandle = My_Text_XYZ.ItemHandle
                    Else

                        ItemHandle = ""
                    End If

                Case "PROFILESTATION"
                    If My_Update_Profile_Station IsNot Nothing Then
                        ItemHandle = My_Update_Profile_Station.ItemHandle
                    Else

                        ItemHandle = ""
                    End If

                Case "FEATURELINEXYZ"
                    If My_FeatureLine_XYZ IsNot Nothing Then
                        ItemHandle = My_FeatureLine_XYZ.ItemHandle
                    Else

                        ItemHandle = ""
                    End If

                ' The surface case reads the wrapper directly, with no Nothing check like the
                ' other cases have.
                Case "SURFACEXYZ"
                    ItemHandle = My_ReferenceSurface_XYZ.ItemHandle

                Case Else
                    ItemHandle = ""
            End Select
        End Get
    End Property
#End Region

#Region "Functions"
    ''' <summary>
    ''' Produces an indented text report: a header line, the broken reason if any, and then the
    ''' wrapper's own description indented four more spaces. For example, Indent 2 puts the wrapper
    ''' at indent 6.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = ""
        Dim spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim indent2 As Integer = Indent + 4

        ToDescription = ToDescription & spaces & "Reference Item" & vbCrLf
        ' Reading IsBroken here can itself add reasons, so the text printed on the next line
        ' includes any failures found during this call.
        If IsBroken Then
            ToDescription = ToDescription & spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        Select Case (Reference_Item_Type.ToUpper)
            Case "BLOCKXYZ"
                If Not My_Block_XYZ Is Nothing Then ToDescription = ToDescription & My_Block_XYZ.ToDescription(indent2)
            Case "AECCCOGOXYZ"
                If Not My_AeccCogo_XYZ Is Nothing Then ToDescription = ToDescription & My_AeccCogo_XYZ.ToDescription(indent2)
            Case "TEXTXYZ"
                If Not My_Text_XYZ Is Nothing Then ToDescription = ToDescription & My_Text_XYZ.ToDescription(indent2)
            Case "PROFILESTATION"
                If Not My_Update_Profile_Station Is Nothing Then ToDescription = ToDescription & My_Update_Profile_Station.ToDescription(indent2)
            Case "FEATURELINEXYZ"
                If Not My_FeatureLine_XYZ Is Nothing Then ToDescription = ToDescription & My_FeatureLine_XYZ.ToDescription(indent2)
            Case "SURFACEXYZ"
                ToDescription = ToDescription & My_ReferenceSurface_XYZ.ToDescription(indent2)
            ' An unknown type throws ArgumentException, and the header text built so far is
            ' discarded.
            Case Else
                Throw New System.ArgumentException("Invalid XML Definition")
        End Select

        ToDescription = ToDescription
    End Function

    ''' <summary>
    ''' Returns "Reference=" followed by the wrapper's string. The suffix is empty when the wrapper
    ''' is Nothing, and an unknown type throws.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case (Reference_Item_Type.ToUpper)
            Case "BLOCKXYZ"
                ToString = "Reference=" & If(My_Block_XYZ Is Nothing, "", My_Block_XYZ.ToString)
            Case "AECCCOGOXYZ"
                ToString = "Reference=" & If(My_AeccCogo_XYZ Is Nothing, "", My_AeccCogo_XYZ.ToString)
            Case "TEXTXYZ"
                ToString = "Reference=" & If(My_Text_XYZ Is Nothing, "", My_Text_XYZ.ToString)
            Case "PROFILESTATION"
                ToString = "Reference=" & If(My_Update_Profile_Station Is Nothing, "", My_Update_Profile_Station.ToString)
            Case "FEATURELINEXYZ"
                ToString = "Reference=" & If(My_FeatureLine_XYZ Is Nothing, "", My_FeatureLine_XYZ.ToString)
            Case "SURFACEXYZ"
                ToString = "Reference=" & My_ReferenceSurface_XYZ.ToString
            Case Else
                Throw New System.ArgumentException("Invalid XML Definition")
        End Select

    End Function

    ''' <summary>
    ''' Builds an AutoCAD ResultBuffer that starts with a "reference type" entry naming the type,
    ''' followed by the wrapper's own ToList entries.
    ''' </summary>
    Function ToList() As ResultBuffer
        ToList = New ResultBuffer

        Select Case (Reference_Item_Type.ToUpper)
            Case "BLOCKXYZ"
                ' The type entry is added even when the wrapper is Nothing, so the buffer still
                ' names the type with no coordinate data after it.
                ceResultBuffer.AddStringToResult(ToList, "reference type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(ToList, My_Block_XYZ.ToList)
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(ToList, "reference type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(ToList, My_AeccCogo_XYZ.ToList)
            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(ToList, "reference type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(ToList, My_Text_XYZ.ToList)
            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(ToList, "reference type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(ToList, My_Update_Profile_Station.ToList)
            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(ToList, "reference type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(ToList, My_FeatureLine_XYZ.ToList)
            Case "SURFACEXYZ"
                ceResultBuffer.AddStringToResult(ToList, "reference type", "SURFACEXYZ")
                ceResultBuffer.AddResultBufferToResult(ToList, My_ReferenceSurface_XYZ.ToList)
            ' As in ToDescription and ToString, an unrecognised type throws ArgumentException
            ' instead of returning an empty buffer.
            Case Else
                Throw New System.ArgumentException("Invalid XML Definition")
        End Select
    End Function

#End Region


End Class
