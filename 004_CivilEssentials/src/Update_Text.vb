' Wraps drawing objects that a relationship links together and keeps each link as XML, so that it
' can be stored and rebuilt later. Update_Text passes position, text, angle, key and handle
' through to one of three inner wrappers, picked by a type string. Reference_Surface and the
' profile reference each resolve a drawing handle and work out an elevation, or a station, offset
' and elevation, for a given plan X and Y. Each class can be built from a saved XML node, where
' lookup failures set a broken flag and add to a reason string, or from a live object, where it
' writes its own XML. Option Compare Text makes plain string comparisons and Select Case in this
' file ignore case.
Option Compare Text

Imports System.Math
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Holds exactly one inner wrapper (block attribute, Civil point or text), chosen by
''' Reference_Item_Type. Every member switches on that same string, so the type text and the
''' populated wrapper field must always agree.
''' </summary>
Class Update_Text

    ''' <summary>
    ''' Once set to True, this flag never goes back to False. IsBroken returns early on it, so each
    ''' failure reason is added only once.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons are appended with a " || " prefix, so several failures read as one chain, for
    ''' example " || Could not create item: TEXTXYZ".
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private Reference_Item_Type As String
    ''' <summary>
    ''' After the constructor runs, this is the first child of REFERENCE_ITEM_OBJECT, not the
    ''' wrapper element itself. It is the node the inner wrapper is rebuilt from.
    ''' </summary>
    Private Reference_Item_Node As XmlNode
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ

    ''' <summary>
    ''' Keeps the given node as its XML definition and does not call CreateXMLDefinition, so the
    ''' stored XML is written back unchanged. Only building the inner wrapper is guarded; a missing
    ''' type node or object node throws to the caller.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode)
        XMLDefinition = XMLInfo
        Dim typeNode As XmlNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = typeNode.InnerText
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        Reference_Item_Node = Reference_Item_Node.FirstChild

        Try
            ' ToUpper plus Option Compare Text make the match case-insensitive. An unknown type
            ' throws here on purpose, so the Catch below records it as a broken link.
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
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could not create item: " & Reference_Item_Type.ToUpper
        End Try
    End Sub

    ''' <summary>
    ''' Each live-object constructor sets the type string first, builds the wrapper, then calls
    ''' CreateXMLDefinition. That method reads both the type and the wrapper, so this order is
    ''' required.
    ''' </summary>
    Public Sub New(ByVal NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint)
        Reference_Item_Type = "AECCCOGOXYZ"
        ' The second argument is the name of the field the point wrapper reads and writes. For a
        ' Civil point it is the raw description.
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
    ''' Builds REFERENCE_ITEM &gt; REFERENCE_ITEM_TYPE + REFERENCE_ITEM_OBJECT. The inner wrapper's
    ''' XML is copied as markup into the object element, and this layout matches what the XML
    ''' constructor reads back.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim XMLDef As New xmlDocument
        Dim XMLRefItem As XmlElement
        Dim XMLRefItemType As XmlElement
        Dim XMLRefItemObject As XmlElement

        XMLRefItem = XMLDef.CreateElement("REFERENCE_ITEM")
        XMLRefItemType = XMLDef.CreateElement("REFERENCE_ITEM_TYPE")
        XMLRefItemObject = XMLDef.CreateElement("REFERENCE_ITEM_OBJECT")

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ' Setting InnerXml from OuterXml re-parses the wrapper's node into this document.
                ' This avoids importing a node that belongs to a different XmlDocument.
                XMLRefItemObject.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                XMLRefItemObject.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                XMLRefItemObject.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Could not create XML Definition "
                ' On an unknown type, XMLDefinition is left as it was, which is Nothing for a
                ' freshly built instance.
                Exit Sub
        End Select

        XMLRefItemType.InnerText = Reference_Item_Type


        XMLDef.AppendChild(XMLRefItem)
        XMLRefItem.AppendChild(XMLRefItemType)
        XMLRefItem.AppendChild(XMLRefItemObject)

        XMLDefinition = XMLRefItem
    End Sub

    ''' <summary>
    ''' X, y and Text pass straight through to the active wrapper and throw on an unknown type. If
    ''' construction failed, the wrapper field is Nothing, so calls on a broken link fail there as
    ''' well.
    ''' </summary>
    Public Property X() As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    X = My_Block_XYZ.X
                Case "AECCCOGOXYZ"
                    X = My_AeccCogo_XYZ.X
                Case "TEXTXYZ"
                    X = My_Text_XYZ.X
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
                    y = My_Block_XYZ.Y
                Case "AECCCOGOXYZ"
                    y = My_AeccCogo_XYZ.Y
                Case "TEXTXYZ"
                    y = My_Text_XYZ.Y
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
                    Text = My_Block_XYZ.Text
                Case "AECCCOGOXYZ"
                    Text = My_AeccCogo_XYZ.Text
                Case "TEXTXYZ"
                    Text = My_Text_XYZ.Text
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
    ''' First returns any failure already recorded. Otherwise it asks the active wrapper whether its
    ''' own link is broken, and treats a missing wrapper as broken too. A detected break is stored,
    ''' so later calls take the early return.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            If _IsRelationshipBroken = True Then
                Return _IsRelationshipBroken
            End If

            ' With an unrecognised type, no case matches and the stored flag is returned, which is
            ' False unless set earlier.
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    If Not My_Block_XYZ Is Nothing Then
                        If My_Block_XYZ.IsBroken = True Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is Broken "
                        End If
                    Else
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Block is nothing. "
                    End If
                Case "AECCCOGOXYZ"
                    If Not My_AeccCogo_XYZ Is Nothing Then
                        If My_AeccCogo_XYZ.IsBroken = True Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is Broken"
                        End If
                    Else
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Cogo is nothing. "
                    End If
                Case "TEXTXYZ"
                    If Not My_Text_XYZ Is Nothing Then
                        If My_Text_XYZ.IsBroken = True Then
                            _IsRelationshipBroken = True
                            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is Broken"
                        End If
                    Else
                        _IsRelationshipBroken = True
                        _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Item Text is nothing. "
                    End If
            End Select

            IsBroken = _IsRelationshipBroken
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property

    ''' <summary>
    ''' Unlike X and Text, the key and handle return an empty string for an unknown type instead of
    ''' throwing.
    ''' </summary>
    Public ReadOnly Property UpdateKey As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    UpdateKey = My_Block_XYZ.Key
                Case "AECCCOGOXYZ"
                    UpdateKey = My_AeccCogo_XYZ.Key
                Case "TEXTXYZ"
                    UpdateKey = My_Text_XYZ.Key
                Case Else
                    UpdateKey = ""
            End Select
        End Get
    End Property

    Public ReadOnly Property ItemHandle() As String
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    ItemHandle = My_Block_XYZ.ItemHandle
                Case "AECCCOGOXYZ"
                    ItemHandle = My_AeccCogo_XYZ.ItemHandle
                Case "TEXTXYZ"
                    ItemHandle = My_Text_XYZ.ItemHandle
                Case Else
                    ItemHandle = ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The getter gives 0 for an unknown type, and the setter drops the value without an error.
    ''' </summary>
    Public Property Angle As Double
        Get
            Select Case Reference_Item_Type.ToUpper
                Case "BLOCKXYZ"
                    Angle = My_Block_XYZ.Angle
                Case "AECCCOGOXYZ"
                    Angle = My_AeccCogo_XYZ.Angle
                Case "TEXTXYZ"
                    Angle = My_Text_XYZ.Angle
                Case Else
                    Angle = 0.0#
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
    ''' Calls IsBroken before adding the reason text, because IsBroken may still add the current
    ''' failure. The inner wrapper's description is indented four more spaces; with Indent 2 the
    ''' header gets 2 spaces and the wrapper gets 6.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String

        ToDescription = ""
        Dim sb As New System.Text.StringBuilder
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim FurtherIndented As Integer = Indent + 4
        sb.Append(Spaces & "Updated Text Item: " & vbNewLine)

        If IsBroken = True Then
            sb.Append(Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine)
        End If

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then sb.Append(My_Block_XYZ.ToDescription(FurtherIndented))
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then sb.Append(My_AeccCogo_XYZ.ToDescription(FurtherIndented))
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then sb.Append(My_Text_XYZ.ToDescription(FurtherIndented))
            Case Else
                ' This text is added with no indent and no trailing newline.
                sb.Append("Reference Item has invalid xml")
        End Select

        ToDescription = sb.ToString
    End Function

    Public Overrides Function ToString() As String
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ToString = "Update=" & My_Block_XYZ.ToString
            Case "AECCCOGOXYZ"
                ToString = "Update=" & My_AeccCogo_XYZ.ToString
            Case "TEXTXYZ"
                ToString = "Update=" & My_Text_XYZ.ToString
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function

    ''' <summary>
    ''' Writes an "update type" entry naming the wrapper kind, then adds the wrapper's own list to
    ''' it, so the reader can tell which fields follow.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim rbList As ResultBuffer = New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                Call ceResultBuffer.AddStringToResult(rbList, "update type", "BLOCKXYZ")
                Call ceResultBuffer.AddResultBufferToResult(rbList, My_Block_XYZ.ToList)
                ToList = rbList
            Case "AECCCOGOXYZ"
                Call ceResultBuffer.AddStringToResult(rbList, "update type", "AECCCOGOXYZ")
                Call ceResultBuffer.AddResultBufferToResult(rbList, My_AeccCogo_XYZ.ToList)
                ToList = rbList
            Case "TEXTXYZ"
                Call ceResultBuffer.AddStringToResult(rbList, "update type", "TEXTXYZ")
                Call ceResultBuffer.AddResultBufferToResult(rbList, My_Text_XYZ.ToList)
                Return rbList
            Case Else
                Throw New ArgumentException("Invalid XML Definition")
        End Select
    End Function

    ''' <summary>
    ''' Passes the deletion to the active wrapper only. This object's XML definition is not changed.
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

''' <summary>
''' Links a surface by handle and takes its elevation once, at the plan point given when it is
''' built. Moving the point later does not recompute the elevation.
''' </summary>
Class Reference_Surface

    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private ReferenceSurface As Autodesk.AECC.Interop.Land.AeccSurface
    ''' <summary>
    ''' The drawing handle string is the only part of the link that is stored in XML. The surface
    ''' object is looked up again from it each time the XML constructor runs.
    ''' </summary>
    Private Handle As String
    Private UpdateX As Double
    Private UpdateY As Double
    Private dElevation As Double

    ''' <summary>
    ''' Resolves the handle in the active Civil document, checks that the object is a TIN, TIN
    ''' volume or grid surface, then samples the elevation. Each failure sets the broken flag and
    ''' stops, so the fields after that step keep their defaults.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y
        '----- get handle
        Dim handleNode As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Handle = handleNode.InnerText
        '----- get reference surface
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            acadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try

        ' The object name is compared to fixed type names rather than checking the COM type. Any
        ' other surface or object type is reported as "not a surface".
        If acadEntity.ObjectName.ToUpper = "AECCDBSURFACETIN" Or acadEntity.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or acadEntity.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
            ReferenceSurface = acadEntity
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a surface (" & Handle & ")"
            Exit Sub
        End If
        '----- get elevation
        Try
            dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Cannot get surface elevation at the specified location "
            ' When sampling fails, for example at a point outside the surface, the elevation is
            ' set to 0, which could be mistaken for a real value. Check IsBroken before using it.
            dElevation = 0.0#
        End Try
    End Sub
    ''' <summary>
    ''' In this constructor the elevation lookup is not guarded, so a point the surface cannot
    ''' sample throws to the caller instead of marking the link broken.
    ''' </summary>
    Public Sub New(ByVal TheSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByVal X As Double, ByVal Y As Double)
        ReferenceSurface = TheSurface
        Handle = ReferenceSurface.Handle
        UpdateX = X
        UpdateY = Y
        '----- create XMLDefinition
        Call CreateXMLDefinition()
        '----- get elevation
        dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
    End Sub

    ''' <summary>
    ''' Writes REFERENCE_SURFACE with the type "SURFACE" and the handle. The XML constructor reads
    ''' only HANDLE back from it.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim XMLDef As New xmlDocument
        Dim XRefSurface As XmlElement
        Dim XRefItemType As XmlElement
        Dim XHandle As XmlElement

        XRefSurface = XMLDef.CreateElement("REFERENCE_SURFACE")
        XRefItemType = XMLDef.CreateElement("REFERENCE_ITEM_TYPE")
        XHandle = XMLDef.CreateElement("HANDLE")

        XRefItemType.InnerText = "SURFACE"
        XHandle.InnerText = ReferenceSurface.Handle

        XMLDef.AppendChild(XRefSurface)
        XRefSurface.AppendChild(XRefItemType)
        XRefSurface.AppendChild(XHandle)

        XMLDefinition = XRefSurface
    End Sub

    ''' <summary>
    ''' Holds the value taken at construction time. It is 0 if the link broke before or during
    ''' sampling.
    ''' </summary>
    Public ReadOnly Property Elevation() As Double
        Get
            Elevation = dElevation
        End Get
    End Property

    Public ReadOnly Property IsBroken As Boolean
        Get
            IsBroken = _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property
    Public ReadOnly Property ItemHandle() As String
        Get
            ItemHandle = Handle
        End Get
    End Property
    ''' <summary>
    ''' The description always ends with the handle line, with no trailing newline. The name line
    ''' appears only when the surface was resolved.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String

        ToDescription = ""
        Dim sb As New System.Text.StringBuilder
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim FurtherIndented As Integer = Indent + 4
        sb.Append(Spaces & "Reference Surface" & vbNewLine)
        If _IsRelationshipBroken = True Then
            sb.Append(Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine)
        End If
        If Not ReferenceSurface Is Nothing Then
            sb.Append(Spaces & "Name : " & ReferenceSurface.Name & vbNewLine)
        End If
        sb.Append(Spaces & "Handle : " & Handle)
        ToDescription = sb.ToString
    End Function

    ''' <summary>
    ''' A broken link with no resolved surface gives an empty name.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = "Reference::Surface=" & If(ReferenceSurface Is Nothing, "", ReferenceSurface.Name)
    End Function
    ''' <summary>
    ''' A broken link with no resolved surface gives an empty name, as ToString does.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim rbList As ResultBuffer = New ResultBuffer
        Call ceResultBuffer.AddStringToResult(rbList, "reference surface", If(ReferenceSurface Is Nothing, "", ReferenceSurface.Name))
        Return rbList
    End Function

End Class

''' <summary>
''' The shared contract for references that turn a plan point into a station, offset and elevation
''' along a line. It lets callers treat profile and feature-line references the same way.
''' </summary>
MustInherit Class Reference_Line_From_Plan_Abstract

    Public MustOverride ReadOnly Property Station() As Double

    Public MustOverride ReadOnly Property Offset() As Double

    Public MustOverride ReadOnly Property Elevation() As Double

    Public MustOverride ReadOnly Property XMLNodeDefinition() As XmlNode

    Public MustOverride ReadOnly Property Handle() As String

    Public MustOverride Function ToDescription(ByVal Indent As Integer) As String

    Public MustOverride Overrides Function ToString() As String

    Public MustOverride Function ToList() As ResultBuffer

    Public MustOverride ReadOnly Property IsBroken As Boolean

End Class

''' <summary>
''' Picks a concrete reference from the saved REFERENCE_ITEM_TYPE, or from the live object's type,
''' and passes every member on to it through RefAbstract.
''' </summary>
Class Reference_GenericLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    Private RefFeatureLine As Reference_FeatureLine_From_Plan
    Private RefProfile As Reference_Profile_From_Plan
    ''' <summary>
    ''' Points to the same object as whichever of the two typed fields is set. The members use only
    ''' this field.
    ''' </summary>
    Private RefAbstract As Reference_Line_From_Plan_Abstract

    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)

        Dim ReferenceType As String = XMLInfo.SelectSingleNode("REFERENCE_ITEM_TYPE").InnerText

        ' Because of Option Compare Text this comparison ignores case. A type other than
        ' FEATURELINE or PROFILE leaves every field unset.
        If ReferenceType = "FEATURELINE" Then
            RefFeatureLine = New Reference_FeatureLine_From_Plan(XMLInfo, X, Y)
            RefAbstract = RefFeatureLine
        ElseIf ReferenceType = "PROFILE" Then
            RefProfile = New Reference_Profile_From_Plan(XMLInfo, X, Y)
            RefAbstract = RefProfile
        End If
    End Sub

    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        RefProfile = New Reference_Profile_From_Plan(TheProfile, X, Y)
        RefAbstract = RefProfile

    End Sub

    Public Sub New(ByVal TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        RefFeatureLine = New Reference_FeatureLine_From_Plan(TheFeatureline, X, Y)
        RefAbstract = RefFeatureLine

    End Sub


    Public Overrides ReadOnly Property Station() As Double
        Get
            Station = RefAbstract.Station
        End Get
    End Property

    Public Overrides ReadOnly Property Offset() As Double
        Get
            Offset = RefAbstract.Offset
        End Get
    End Property

    Public Overrides ReadOnly Property Elevation() As Double
        Get
            Elevation = RefAbstract.Elevation
        End Get
    End Property

    Public Overrides ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            XMLNodeDefinition = RefAbstract.XMLNodeDefinition
        End Get
    End Property

    Public Overrides ReadOnly Property Handle() As String
        Get
            Handle = RefAbstract.Handle
        End Get
    End Property

    Public Overrides ReadOnly Property IsBroken As Boolean
        Get
            IsBroken = RefAbstract.IsBroken
        End Get
    End Property

    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = RefAbstract.ToDescription(Indent)
    End Function

    Public Overrides Function ToString() As String
        ToString = RefAbstract.ToString
    End Function

    Public Overrides Function ToList() As ResultBuffer
        ToList = RefAbstract.ToList
    End Function
End Class

''' <summary>
''' Links a profile by handle and works out the station and offset of a plan point along the
''' profile's alignment, plus the profile elevation there.
''' </summary>
Class Reference_Profile_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private ReferenceProfile As Autodesk.AECC.Interop.Land.AeccProfile
    Private _Handle As String
    Private UpdateX As Double
    Private UpdateY As Double
    ''' <summary>
    ''' Station, offset and elevation are worked out once, when the object is built. They stay 0 if
    ''' the XML constructor stops early on a broken link.
    ''' </summary>
    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

    ''' <summary>
    ''' Resolves the handle and checks for the profile object type. It returns before any
    ''' calculation if either check fails, so the calculation only runs on a resolved profile.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y
        '----- get handle
        Dim handleNode As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        _Handle = handleNode.InnerText
        '----- get alignment
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            acadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & _Handle & ")"
            Exit Sub
        End Try

        ' Only objects whose name is "AECCDBVALIGNMENT" are accepted. Anything else is recorded as
        ' "not a profile".
        If acadEntity.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
            ReferenceProfile = acadEntity
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a profile (" & _Handle & ")"
            Exit Sub
        End If
        '----- get station for plan point
        CaclulateStationOffsetElevation()

    End Sub
    ''' <summary>
    ''' This constructor does not check the profile, and the calculation is not guarded, so an
    ''' alignment lookup failure throws to the caller.
    ''' </summary>
    Public Sub New(ByVal TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, ByVal X As Double, ByVal Y As Double)
        ReferenceProfile = TheProfile
        _Handle = ReferenceProfile.Handle
        UpdateX = X
        UpdateY = Y
        '----- create XMLDefinition
        Call CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub
    ''' <summary>
    ''' Writes REFERENCE_PROFILE with the type "PROFILE" and the handle. The generic wrapper reads
    ''' REFERENCE_ITEM_TYPE from this node to rebuild the right kind.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim XMLDef As New xmlDocument
        Dim XMLProfileRef As XmlElement
        Dim XMLRefItemType As XmlElement
        Dim XMLHandle As XmlElement

        XMLProfileRef = XMLDef.CreateElement("REFERENCE_PROFILE")
        XMLRefItemType = XMLDef.CreateElement("REFERENCE_ITEM_TYPE")
        XMLHandle = XMLDef.CreateElement("HANDLE")

        XMLRefItemType.InnerText = "PROFILE"
        XMLHandle.InnerText = ReferenceProfile.Handle

        XMLDef.AppendChild(XMLProfileRef)
        XMLProfileRef.AppendChild(XMLRefItemType)
        XMLProfileRef.AppendChild(XMLHandle)

        XMLDefinition = XMLProfileRef
    End Sub
    ''' <summary>
    ''' Projects the point onto the alignment, which gives the station and offset through ByRef
    ''' arguments. It then clamps only the station to the profile's station range, so the elevation
    ''' can always be sampled.
    ''' </summary>
    Private Sub CaclulateStationOffsetElevation()

        ReferenceProfile.Alignment.StationOffset(UpdateX, UpdateY, dStation, dOffset)

        ' For example, with a profile from station 100 to 500, a projected station of 40 becomes
        ' 100 and one of 620 becomes 500. The offset keeps its original, unclamped value.
        If dStation < ReferenceProfile.StartingStation Then
            dStation = ReferenceProfile.StartingStation
        End If
        If dStation > ReferenceProfile.EndingStation Then
            dStation = ReferenceProfile.EndingStation
        End If
        ' The elevation comes from the clamped station. A point beyond either end therefore takes
        ' the end elevation.
        dElevation = ReferenceProfile.ElevationAt(dStation)


    End Sub

    Public Overrides ReadOnly Property Station() As Double
        Get
            Station = dStation
        End Get
    End Property
    Public Overrides ReadOnly Property Offset() As Double
        Get
            Offset = dOffset
        End Get
    End Property
    Public Overrides ReadOnly Property Elevation() As Double
        Get
            Elevation = dElevation
        End Get
    End Property
    Public Overrides ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property
    Public Overrides ReadOnly Property Handle() As String
        Get
            Handle = _Handle
        End Get
    End Property
    Public Overrides ReadOnly Property IsBroken As Boolean
        Get
            IsBroken = _IsRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' The alignment, profile, station and elevation lines are added only when the profile
    ''' resolved. The station is rounded to two decimals, while the elevation is shown in full.
    ''' </summary>
    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        ToDescription = ""
        Dim sb As New System.Text.StringBuilder
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim FurtherIndented As Integer = Indent + 4
        sb.Append(Spaces & "Reference is a Profile" & vbNewLine)
        If _IsRelationshipBroken = True Then
            sb.Append(Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine)
        End If
        If Not ReferenceProfile Is Nothing Then
            sb.Append(Spaces & "Alignment Name: " & ReferenceProfile.Alignment.Name & vbNewLine)
            sb.Append(Spaces & "Profile Name: " & ReferenceProfile.Name & vbNewLine)
            sb.Append(Spaces & "Station: " & Math.Round(dStation, 2).ToString & vbNewLine)
            sb.Append(Spaces & "Elevation At Station: " & dElevation.ToString & vbNewLine)
        End If
        sb.Append(Spaces & "_Handle: " & _Handle)
        ToDescription = sb.ToString
    End Function

    ''' <summary>
    ''' A broken link, whose profile did not resolve, gives only its handle.
    ''' </summary>
    Public Overrides Function ToString() As String
        If ReferenceProfile Is Nothing Then Return "Reference=Profile::Handle=" & _Handle
        ' The station is rounded to two decimals here, as in the description. For example, 123.456
        ' is shown as 123.46.
        ToString = "Reference=Profile::AlignName=" & ReferenceProfile.Alignment.Name & ",Profile=" & ReferenceProfile.Name & ",Station=" & Math.Round(dStation, 2).ToString
    End Function
    ''' <summary>
    ''' A broken link, whose profile did not resolve, gives an empty list. The station is passed on
    ''' as a Decimal.
    ''' </summary>
    Public Overrides Function ToList() As ResultBuffer
        Dim rbList As ResultBuffer = New ResultBuffer
        If ReferenceProfile Is Nothing Then Return rbList
        Call ceResultBuffer.AddStringToResult(rbList, "reference alignment", ReferenceProfile.Alignment.Name)
        Call ceResultBuffer.AddStringToResult(rbList, "reference profile", ReferenceProfile.Name)
        Call ceResultBuffer.AddDecimalToResult(rbList, "reference station", CDec(dStation))
        Return rbList
    End Function
End Class
