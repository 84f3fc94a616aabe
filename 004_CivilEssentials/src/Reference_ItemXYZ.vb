' Holds one reference to a drawing or Civil 3D item (a block, COGO point, text, profile station,
' feature line or surface point) that supplies X, Y and Z coordinates, together with an XML
' definition of it. An instance is built either from a stored XML node, which is parsed into the
' matching wrapper object, or from a live object, in which case the wrapper is built first and
' CreateXMLDefinition then writes the XML. Reference_Item_Type picks the one wrapper field that
' gets filled, and every property and output method switches on that string to delegate to it.
' Failures set a latched broken flag with a growing reason string, which IsBroken and
' ToDescription report.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.AECC.Interop.Pipes
Imports Autodesk.AeccXLand
Imports Autodesk.AECC.Interop.Land

Imports Excel = Microsoft.Office.Interop.Excel

Imports System.Xml

Friend Class Reference_ItemXYZ

    ''' <summary>
    ''' Latched flag: once True, nothing in this class sets it back to False, and IsBroken stops
    ''' asking the wrapper.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons are appended, each starting with " || ", so one item can carry several messages,
    ''' such as a constructor failure followed by a later one.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' For XML-built items this is the node passed in; for object-built items it is the
    ''' REFERENCE_ITEM element made by CreateXMLDefinition.
    ''' </summary>
    Private XMLDefinition As XmlNode

    ''' <summary>
    ''' Decides which wrapper field is used. Because of Option Compare Text, each Select Case on it
    ''' matches without regard to case.
    ''' </summary>
    Private Reference_Item_Type As String

    Private Reference_Item_Node As XmlNode

    ''' <summary>
    ''' Only the wrapper that matches Reference_Item_Type is assigned; the others stay Nothing for
    ''' the life of the instance.
    ''' </summary>
    Private My_ReferenceSurface_XYZ As Reference_Surface
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Private My_Update_Profile_Station As Update_Profile_Station
    Private My_FeatureLine_XYZ As FeatureLine_XYZ
    ''' <summary>
    ''' Only set by the surface constructor; X and y read from this point rather than from the
    ''' surface wrapper.
    ''' </summary>
    Private My_Surface_Point As Point2d

    Sub New(ByVal XMLInfo As XmlNode)
        'This object needs a node from the xmlnodedefinition


        XMLDefinition = XMLInfo

        ' These lookups run before the Try, so an exception raised here goes to the caller instead
        ' of marking the item broken.
        Dim TheTypeNode As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = TheTypeNode.InnerText

        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")


        ' The wrapper's own element is the first child of REFERENCE_ITEM_OBJECT, which is the
        ' shape CreateXMLDefinition writes, so XML this class produces can be read back here.
        Reference_Item_Node = Reference_Item_Node.FirstChild


        Try
            Select Case Reference_Item_Type.ToUpper
                'REFERENCE_ITEM_TYPE
                Case "BLOCKXYZ"
                    My_Block_XYZ = New Block_XYZ(Reference_Item_Node)
                    'REFERENCE_ITEM_OBJECT

                Case "AECCCOGOXYZ"
                    My_AeccCogo_XYZ = New AeccCogo_XYZ(Reference_Item_Node)

                Case "TEXTXYZ"
                    My_Text_XYZ = New Text_XYZ(Reference_Item_Node)

                Case "PROFILESTATION"
                    My_Update_Profile_Station = New Update_Profile_Station(Reference_Item_Node)

                Case "FEATURELINEXYZ"
                    My_FeatureLine_XYZ = New FeatureLine_XYZ(Reference_Item_Node)


                ' Any type without a branch above leaves every wrapper Nothing; the item is
                ' flagged broken here and not at a later IsBroken call.
                Case Else
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason += " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " & Reference_Item_Type.ToUpper
            End Select
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason += " || Unable to create Reference Object of type : " & Reference_Item_Type.ToUpper & vbCrLf
        End Try
    End Sub

    ''' <summary>
    ''' Each object constructor sets the type first, because CreateXMLDefinition switches on it,
    ''' then builds the wrapper, which must exist before CreateXMLDefinition reads its
    ''' XMLNodeDefinition.
    ''' </summary>
    Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, ByVal NewElevationMethod As String)
        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub
    ''' <summary>
    ''' For a surface item the 2D point is kept as given, while the elevation is left to the
    ''' Reference_Surface built from the same X and Y.
    ''' </summary>
    Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccSurface, ByVal New2dPoint As Autodesk.AutoCAD.Geometry.Point2d, ByVal NewElevationMethod As String)

        Reference_Item_Type = "SURFACEXYZ"
        My_Surface_Point = New2dPoint
        My_ReferenceSurface_XYZ = New Reference_Surface(NewAeccCogo, New2dPoint.X, New2dPoint.Y)
        Reference_Item_Node = My_ReferenceSurface_XYZ.XMLNodeDefinition

        CreateXMLDefinition()

    End Sub
    Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub
    Sub New(ByVal NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub
    Sub New(ByVal NewText As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewAttributeName As String)
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, NewAttributeName)
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub


    Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal TheStation As Double)
        Reference_Item_Type = "PROFILESTATION"
        My_Update_Profile_Station = New Update_Profile_Station(TheProfile, TheStation)
        Reference_Item_Node = My_Update_Profile_Station.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub
    Sub New(ByVal TheFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal TheStation As Double)
        Reference_Item_Type = "FEATURELINEXYZ"
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureLine, TheStation)
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Builds
    ''' &lt;REFERENCE_ITEM&gt;&lt;REFERENCE_ITEM_TYPE&gt;type&lt;/REFERENCE_ITEM_TYPE&gt;&lt;REFERENCE_ITEM_OBJECT&gt;wrapper
    ''' XML&lt;/REFERENCE_ITEM_OBJECT&gt;&lt;/REFERENCE_ITEM&gt; in a new XmlDocument and stores it
    ''' as XMLDefinition.
    ''' </summary>
    Private Sub CreateXMLDefinition()


        Dim myXmlDocument As New XmlDocument()

        Dim TheReferenceItemNode As XmlElement = myXmlDocument.CreateElement("REFERENCE_ITEM")
        Dim TheReferenceItemTypeNode As XmlElement = myXmlDocument.CreateElement("REFERENCE_ITEM_TYPE")
        Dim TheReferenceItemObjectNode As XmlElement = myXmlDocument.CreateElement("REFERENCE_ITEM_OBJECT")

        TheReferenceItemTypeNode.InnerText = Reference_Item_Type

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Assigning the wrapper's OuterXml to InnerXml parses it again as text inside this
                ' new document, so the stored XML does not share nodes with the wrapper's
                ' document.
                TheReferenceItemObjectNode.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                TheReferenceItemObjectNode.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                TheReferenceItemObjectNode.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                TheReferenceItemObjectNode.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                TheReferenceItemObjectNode.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml
            Case "SURFACEXYZ"
                TheReferenceItemObjectNode.InnerXml = My_ReferenceSurface_XYZ.XMLNodeDefinition.OuterXml
            Case Else
                ' For an unknown type nothing is appended and XMLDefinition keeps its earlier
                ' value; every constructor that calls this method sets a type handled above.
                Exit Sub
        End Select

        ' The REFERENCE_ITEM element becomes the document element, so the node stored in
        ' XMLDefinition has a parent document.
        myXmlDocument.AppendChild(TheReferenceItemNode)
        TheReferenceItemNode.AppendChild(TheReferenceItemTypeNode)
        TheReferenceItemNode.AppendChild(TheReferenceItemObjectNode)
        XMLDefinition = TheReferenceItemNode

    End Sub
    ''' <summary>
    ''' Delegates to the active wrapper; an unknown type gives 0.0 rather than an error, so a broken
    ''' item can read as the origin.
    ''' </summary>
    Public ReadOnly Property X As Double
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
                    ' The surface X and Y come from the stored point, not from the surface, so
                    ' they stay the values given to the constructor.
                    Return My_Surface_Point.X

                Case Else
                    Return 0.0
            End Select
        End Get
    End Property
    Public ReadOnly Property y As Double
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
                    Return 0.0
            End Select
        End Get
    End Property
    Public ReadOnly Property Z As Double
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
                    ' Only Z needs the surface: the elevation comes from the Reference_Surface at
                    ' the point given when it was built.
                    Return My_ReferenceSurface_XYZ.Elevation


                Case Else
                    Return 0.0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' On each call while not yet broken it asks the wrapper again, so a referenced object that
    ''' breaks later is detected then. Once it is broken, later calls return True at once and add no
    ''' more reason text. A SURFACEXYZ item has no branch here, so it reports only the stored flag.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            If _IsRelationshipBroken = False Then
                Select Case Reference_Item_Type.ToUpper
                    Case "BLOCKXYZ"
                        If Not My_Block_XYZ Is Nothing Then
                            If My_Block_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason += " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason += " || Item Block is nothing. "

                        End If
                    Case "AECCCOGOXYZ"
                        If Not My_AeccCogo_XYZ Is Nothing Then
                            If My_AeccCogo_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason += " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason += " || Item Cogo is nothing. "

                        End If

                    Case "TEXTXYZ"
                        If Not My_Text_XYZ Is Nothing Then
                            If My_Text_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason += " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason += " || Item Text is nothing. "

                        End If
                    Case "PROFILESTATION"
                        If Not My_Update_Profile_Station Is Nothing Then
                            If My_Update_Profile_Station.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason += " || Item Profile is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason += " || Item Profile is nothing. "

                        End If
                    Case "FEATURELINEXYZ"
                        If Not My_FeatureLine_XYZ Is Nothing Then
                            If My_FeatureLine_XYZ.IsBroken = True Then
                                _IsRelationshipBroken = True
                                _IsRelationshipBrokenReason += " || Item Featureline is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason += " || Item Featureline is nothing. "

                        End If
                End Select

            End If

            Return _IsRelationshipBroken

        End Get
    End Property

    ''' <summary>
    ''' The node a caller would save to rebuild this item later through the XmlNode constructor.
    ''' </summary>
    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition

        End Get
    End Property

    ''' <summary>
    ''' Returns "" when the active wrapper is Nothing or the type matches no branch, because control
    ''' then falls through to the final Return.
    ''' </summary>
    Public ReadOnly Property ItemHandle As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    If My_Block_XYZ Is Nothing = False Then
                        Return My_Block_XYZ.ItemHandle
                    End If

                Case "AECCCOGOXYZ"
                    If My_AeccCogo_XYZ Is Nothing = False Then
                        Return My_AeccCogo_XYZ.ItemHandle
                    End If

                Case "TEXTXYZ"
                    If My_Text_XYZ Is Nothing = False Then
                        Return My_Text_XYZ.ItemHandle
                    End If
                Case "PROFILESTATION"
                    If My_Update_Profile_Station Is Nothing = False Then
                        Return My_Update_Profile_Station.ItemHandle
                    End If

                Case "FEATURELINEXYZ"
                    If My_FeatureLine_XYZ Is Nothing = False Then
                        Return My_FeatureLine_XYZ.ItemHandle
                    End If

                Case "SURFACEXYZ"
                    ' The surface branch has no Nothing check, since only the surface constructor
                    ' sets this type and it always assigns the wrapper.
                    Return My_ReferenceSurface_XYZ.ItemHandle
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Builds an indented multi-line text report: a header at Indent, an optional broken line, then
    ''' the wrapper's own report indented four more. For example, with Indent = 2 the header uses
    ''' Spaces(2) and the wrapper receives 6.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim RStr As String = ""
        Dim Sp As String = Spaces(Indent)
        Dim SPRef As Integer = Indent + 4

        RStr = RStr & Sp & "Reference Item" & vbCrLf
        ' Going through IsBroken instead of the field can latch the flag and add a reason during
        ' this call, so the reason printed on the next line already includes any new failure.
        If Me.IsBroken = True Then
            RStr = RStr & Sp & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If


        ' A child that is Nothing adds no lines.
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If Not My_Block_XYZ Is Nothing Then RStr += My_Block_XYZ.ToDescription(SPRef)
            Case "AECCCOGOXYZ"
                If Not My_AeccCogo_XYZ Is Nothing Then RStr += My_AeccCogo_XYZ.ToDescription(SPRef)
            Case "TEXTXYZ"
                If Not My_Text_XYZ Is Nothing Then RStr += My_Text_XYZ.ToDescription(SPRef)
            Case "PROFILESTATION"
                If Not My_Update_Profile_Station Is Nothing Then RStr += My_Update_Profile_Station.ToDescription(SPRef)
            Case "FEATURELINEXYZ"
                If Not My_FeatureLine_XYZ Is Nothing Then RStr += My_FeatureLine_XYZ.ToDescription(SPRef)
            Case "SURFACEXYZ"
                RStr += My_ReferenceSurface_XYZ.ToDescription(SPRef)
            Case Else
                ' An unrecognized type throws here, unlike X, y, Z and ItemHandle, which return
                ' defaults for it.
                Throw New ArgumentException("Invalid XML Definition")
        End Select

        Return RStr
    End Function

    ''' <summary>
    ''' Gives "Reference=" followed by the wrapper's text, or just "Reference=" when the wrapper is
    ''' Nothing; an unknown type throws.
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
    ''' Builds a ResultBuffer whose first entry is labelled "reference type" and holds the type
    ''' name, followed by the wrapper's own list if the wrapper exists. An unknown type throws
    ''' instead of returning an empty buffer.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim RItem As New ResultBuffer

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RItem, My_Block_XYZ.ToList)
                Return RItem
            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RItem, My_AeccCogo_XYZ.ToList)
                Return RItem

            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RItem, My_Text_XYZ.ToList)
                Return RItem
            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RItem, My_Update_Profile_Station.ToList)
                Return RItem
            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(RItem, My_FeatureLine_XYZ.ToList)
                Return RItem
            Case "SURFACEXYZ"
                ceResultBuffer.AddStringToResult(RItem, "reference type", "SURFACEXYZ")
                ' The surface branch always appends the wrapper list, relying on the surface
                ' constructor having set it.
                ceResultBuffer.AddResultBufferToResult(RItem, My_ReferenceSurface_XYZ.ToList)
                Return RItem
            Case Else
                Throw New ArgumentException("Invalid XML Definition")

        End Select
    End Function
End Class
