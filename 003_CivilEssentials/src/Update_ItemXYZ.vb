' Wraps one tracked drawing item (a block, a Civil 3D COGO point, a text object, a profile station
' or a feature line) behind a single XYZ interface, chosen by a type string. An instance is built
' either from a saved UPDATE_ITEM XML node or from a live object, and in the second case it writes
' its own UPDATE_ITEM definition. Only one of the five wrapper fields is filled for an instance,
' and every member uses Reference_Item_Type to pick it and forward the call. Failures found while
' building or checking are recorded in a sticky broken flag with an appended reason text.
' IsBroken, ToDescription and XMLNodeDefinition let callers check, report and save the item.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices


Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acCmEnt = Autodesk.AutoCAD.Colors.EntityColor
Imports acCmColor = Autodesk.AutoCAD.Colors.Color
Imports System.Math
Imports System.Xml
Friend Class Update_ItemXYZ
    ''' <summary>
    ''' Once set True, nothing in this class sets it back to False, so IsBroken stops querying the
    ''' wrapped object after the first failure.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Starts empty so that each failure can append its own " || "-prefixed reason, building a
    ''' running log of why the item is broken.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    ''' <summary>
    ''' Holds either the node passed to the XML constructor or the UPDATE_ITEM element built by
    ''' CreateXMLDefinition; XMLNodeDefinition returns it as is.
    ''' </summary>
    Private XMLDefinition As XmlNode
    ''' <summary>
    ''' Every dispatch compares this upper-cased, so a value read from XML in any letter case still
    ''' matches; the live-object constructors store it already in upper case.
    ''' </summary>
    Private Reference_Item_Type As String
    Private Reference_Item_Node As XmlNode
    ''' <summary>
    ''' Of these five wrapper fields, the one matching Reference_Item_Type is the only one any
    ''' constructor assigns; the others stay Nothing for the life of the instance.
    ''' </summary>
    Private My_AeccCogo_XYZ As AeccCogo_XYZ
    Private My_Block_XYZ As Block_XYZ
    Private My_Text_XYZ As Text_XYZ
    Private My_Update_Profile_Station As Update_Profile_Station
    Private My_FeatureLine_XYZ As FeatureLine_XYZ

    ''' <summary>
    ''' Expects child elements REFERENCE_ITEM_TYPE and REFERENCE_ITEM_OBJECT; if either is missing,
    ''' SelectSingleNode yields Nothing and the member access on the next line throws before the Try
    ''' is reached.
    ''' </summary>
    Public Sub New(XMLInfo As XmlNode)
        XMLDefinition = XMLInfo

        Dim ItemTypeNode = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_TYPE")
        Reference_Item_Type = ItemTypeNode.InnerText


        ' The wrapper's own definition is the first child of REFERENCE_ITEM_OBJECT, the same
        ' layout CreateXMLDefinition writes, so saved items load back through this path.
        Reference_Item_Node = XMLDefinition.SelectSingleNode("REFERENCE_ITEM_OBJECT")
        Reference_Item_Node = Reference_Item_Node.FirstChild
        ' Only the wrapper construction is guarded; a failure leaves the wrapper field Nothing and
        ' marks the item broken instead of letting the exception escape the constructor.
        Try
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
                ' An unknown type does not throw here; the item is only flagged, and later calls
                ' to IsDirty, X, Y or Z will throw ArgumentException for it.
                Case Else
                    _IsRelationshipBroken = True
                    _IsRelationshipBrokenReason += " || Type is not Block/Cogo/Text/Profile/Featureline.  It is : " & Reference_Item_Type.ToUpper
            End Select
        Catch
            ' The bare Catch takes any exception from the wrapper constructor; IsBroken will later
            ' add a further "is nothing" reason because the field was never assigned.
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason += " || Unable to create Reference Object of type : " & Reference_Item_Type.ToUpper
        End Try
    End Sub

    ''' <summary>
    ''' Each live-object constructor sets the type, builds the matching wrapper from the drawing
    ''' object, then calls CreateXMLDefinition, which needs both to be set first.
    ''' </summary>
    Public Sub New(NewAeccCogo As Autodesk.AECC.Interop.Land.AeccPoint, NewElevationMethod As String)
        Reference_Item_Type = "AECCCOGOXYZ"
        My_AeccCogo_XYZ = New AeccCogo_XYZ(NewAeccCogo, NewElevationMethod)
        Reference_Item_Node = My_AeccCogo_XYZ.XMLNodeDefinition

        '     <UPDATE_ITEM>
        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Block constructor without an attribute name; the Block_XYZ wrapper receives only the block
    ''' reference.
    ''' </summary>
    Public Sub New(NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        '     <UPDATE_ITEM>
        CreateXMLDefinition()
    End Sub


    ''' <summary>
    ''' Same as the block constructor above, but passes an attribute name through to Block_XYZ.
    ''' </summary>
    Public Sub New(NewBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, NewAttributeName As String)
        Reference_Item_Type = "BLOCKXYZ"
        My_Block_XYZ = New Block_XYZ(NewBlock, NewAttributeName)
        Reference_Item_Node = My_Block_XYZ.XMLNodeDefinition

        CreateXMLDefinition()
    End Sub


    ''' <summary>
    ''' Text item; the attribute name is handed to Text_XYZ unchanged.
    ''' </summary>
    Public Sub New(NewText As Autodesk.AutoCAD.Interop.Common.AcadText, NewAttributeName As String)
        Reference_Item_Type = "TEXTXYZ"
        My_Text_XYZ = New Text_XYZ(NewText, NewAttributeName)
        Reference_Item_Node = My_Text_XYZ.XMLNodeDefinition
        '     <UPDATE_ITEM>
        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Profile item at a given station, passed to Update_Profile_Station unchanged.
    ''' </summary>
    Public Sub New(TheProfile As Autodesk.AECC.Interop.Land.AeccProfile, TheStation As Double)
        Reference_Item_Type = "PROFILESTATION"
        My_Update_Profile_Station = New Update_Profile_Station(TheProfile, TheStation)
        Reference_Item_Node = My_Update_Profile_Station.XMLNodeDefinition

        '     <UPDATE_ITEM>
        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Feature line item at a given station, passed to FeatureLine_XYZ unchanged.
    ''' </summary>
    Public Sub New(TheFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, TheStation As Double)
        Reference_Item_Type = "FEATURELINEXYZ"
        My_FeatureLine_XYZ = New FeatureLine_XYZ(TheFeatureline, TheStation)
        Reference_Item_Node = My_FeatureLine_XYZ.XMLNodeDefinition

        '     <UPDATE_ITEM>
        CreateXMLDefinition()
    End Sub

    ''' <summary>
    ''' Builds, in a new XmlDocument, the element UPDATE_ITEM with REFERENCE_ITEM_TYPE holding the
    ''' type text and REFERENCE_ITEM_OBJECT holding the wrapper's definition. For a block this gives
    ''' &lt;UPDATE_ITEM&gt;&lt;REFERENCE_ITEM_TYPE&gt;BLOCKXYZ&lt;/REFERENCE_ITEM_TYPE&gt;&lt;REFERENCE_ITEM_OBJECT&gt;(block
    ''' node)&lt;/REFERENCE_ITEM_OBJECT&gt;&lt;/UPDATE_ITEM&gt;.
    ''' </summary>
    Private Sub CreateXMLDefinition()

        Dim NewDoc As New XmlDocument
        Dim Main_Element = NewDoc.CreateElement("UPDATE_ITEM")
        Dim Type_Element = NewDoc.CreateElement("REFERENCE_ITEM_TYPE")
        Dim Reference_Element = NewDoc.CreateElement("REFERENCE_ITEM_OBJECT")

        '     <REFERENCE_ITEM_TYPE>
        Type_Element.InnerText = Reference_Item_Type


        ' Setting InnerXml reparses the wrapper's OuterXml into NewDoc, so the stored definition
        ' is a snapshot: later changes to the wrapper's own node do not appear in XMLDefinition.
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                Reference_Element.InnerXml = My_Block_XYZ.XMLNodeDefinition.OuterXml
            Case "AECCCOGOXYZ"
                Reference_Element.InnerXml = My_AeccCogo_XYZ.XMLNodeDefinition.OuterXml
            Case "TEXTXYZ"
                Reference_Element.InnerXml = My_Text_XYZ.XMLNodeDefinition.OuterXml
            Case "PROFILESTATION"
                Reference_Element.InnerXml = My_Update_Profile_Station.XMLNodeDefinition.OuterXml
            Case "FEATURELINEXYZ"
                Reference_Element.InnerXml = My_FeatureLine_XYZ.XMLNodeDefinition.OuterXml

            ' On this branch XMLDefinition keeps its previous value, which for the live-object
            ' constructors is Nothing.
            Case Else
                _IsRelationshipBroken = True
                _IsRelationshipBrokenReason += " || Unable to create XML Definition "
                Exit Sub
        End Select

        '     <UPDATE_ITEM>

        NewDoc.AppendChild(Main_Element)
        ' The child elements were created by NewDoc, which is what lets them be appended under
        ' Main_Element.
        Main_Element.AppendChild(Type_Element)
        Main_Element.AppendChild(Reference_Element)

        ' The element, not the document, is stored; its OwnerDocument remains NewDoc.
        XMLDefinition = Main_Element
    End Sub

    ''' <summary>
    ''' Forwards to the wrapper's IsDirty. If the XML constructor failed to build the wrapper, the
    ''' field is Nothing and this throws NullReferenceException rather than the ArgumentException
    ''' used for an unknown type.
    ''' </summary>
    Public ReadOnly Property IsDirty As Boolean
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
    ''' Reads and writes go straight to the wrapped object's X; how a write reaches the drawing
    ''' depends on that wrapper.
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
    ''' Visual Basic names are case-insensitive, so callers may write this property as Y.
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
                Case "PROFILESTATION"
                    Return My_Update_Profile_Station.Y
                Case "FEATURELINEXYZ"
                    Return My_FeatureLine_XYZ.Y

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
    ''' Same forwarding as X and y, for the elevation value.
    ''' </summary>
    Public Property Z As Double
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
    ''' Checks the wrapper only while the item is not yet broken, so each reason is appended once.
    ''' Example: if the block wrapper reports broken, the first call sets the flag and appends " ||
    ''' Item Block is Broken "; a second call returns True at once without querying or appending
    ''' again. An unknown type needs no Else here because its constructor already set the flag.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            ' A missing wrapper counts as broken too, so a failed XML load reports "is nothing" on
            ' top of the earlier construction reason.
            If _IsRelationshipBroken = False Then
                'First Check to see if reference object is valid
                '   If reference object is not valid, then set broken flag

                Select Case Reference_Item_Type.ToUpper
                    Case "BLOCKXYZ"

                        If Not My_Block_XYZ Is Nothing Then
                            If My_Block_XYZ.IsBroken Then
                                _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Block is Broken "
                            End If
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Block is nothing. "
                        End If

                    Case "AECCCOGOXYZ"

                        If Not My_AeccCogo_XYZ Is Nothing Then
                            If My_AeccCogo_XYZ.IsBroken Then
                                _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Cogo is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Cogo is nothing. "
                        End If
                    Case "TEXTXYZ"
                        If Not My_Text_XYZ Is Nothing Then
                            If My_Text_XYZ.IsBroken Then
                                _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Text is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Text is nothing. "
                        End If
                    Case "PROFILESTATION"

                        If Not My_Update_Profile_Station Is Nothing Then
                            If My_Update_Profile_Station.IsBroken Then
                                _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Profile is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Profile is nothing. "
                        End If

                    Case "FEATURELINEXYZ"
                        If Not My_FeatureLine_XYZ Is Nothing Then
                            If My_FeatureLine_XYZ.IsBroken Then
                                _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Featureline is Broken"
                            End If
                        Else
                            _IsRelationshipBroken = True : _IsRelationshipBrokenReason += " || Item Featureline is nothing. "
                        End If

                End Select
            End If
            Return _IsRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored node itself rather than a copy, so changes a caller makes to it change
    ''' this item's definition.
    ''' </summary>
    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return XMLDefinition
        End Get

    End Property

    ''' <summary>
    ''' Unlike X, Y and Z, this never throws for a missing wrapper or an unknown type; both cases
    ''' give an empty string.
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
    ''' Same empty-string fallback as UpdateKey, for the wrapped object's handle.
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
    ''' Produces a multi-line text report: a header line, a broken line if any, then the wrapper's
    ''' own description indented four more places. For Indent 2, the header uses Spaces(2) and the
    ''' wrapper receives 6.
    ''' </summary>
    Public Function ToDescription(Indent As Integer) As String
        Dim Result As String = ""
        Dim TheseSpaces As String = Relationship_Global_Functions.Spaces(Indent)

        Dim Indent4 As Integer = Indent + 4

        Result += TheseSpaces & "Updated Item: " & vbCrLf
        ' Reading IsBroken here may append new reasons, which is why the reason text is read only
        ' after this check.
        If IsBroken Then
            Result += TheseSpaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                If My_Block_XYZ IsNot Nothing Then Result += My_Block_XYZ.ToDescription(Indent4)
            Case "AECCCOGOXYZ"
                If My_AeccCogo_XYZ IsNot Nothing Then Result += My_AeccCogo_XYZ.ToDescription(Indent4)
            Case "TEXTXYZ"
                If My_Text_XYZ IsNot Nothing Then Result += My_Text_XYZ.ToDescription(Indent4)
            Case "PROFILESTATION"
                If My_Update_Profile_Station IsNot Nothing Then Result += My_Update_Profile_Station.ToDescription(Indent4)
            Case "FEATURELINEXYZ"
                If My_FeatureLine_XYZ IsNot Nothing Then Result += My_FeatureLine_XYZ.ToDescription(Indent4)

            Case Else
                ' This message is added without the indent prefix or a line break, unlike the
                ' header lines above.
                Result += "Reference Item has invalid xml"
        End Select


        Return Result
    End Function

    ''' <summary>
    ''' Gives "Update=" followed by the wrapper's own text, just "Update=" when the wrapper is
    ''' missing, and "Error" for an unknown type.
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
    ''' Builds a ResultBuffer whose first entry is an "update type" string holding the upper-case
    ''' type, followed by the wrapper's own entries when the wrapper exists.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim Results As New ResultBuffer
        Select Case Reference_Item_Type.ToUpper
            Case "BLOCKXYZ"
                ceResultBuffer.AddStringToResult(Results, "update type", "BLOCKXYZ")
                If My_Block_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(Results, My_Block_XYZ.ToList)
                Return Results

            Case "AECCCOGOXYZ"
                ceResultBuffer.AddStringToResult(Results, "update type", "AECCCOGOXYZ")
                If My_AeccCogo_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(Results, My_AeccCogo_XYZ.ToList)
                Return Results

            Case "TEXTXYZ"
                ceResultBuffer.AddStringToResult(Results, "update type", "TEXTXYZ")
                If My_Text_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(Results, My_Text_XYZ.ToList)
                Return Results

            Case "PROFILESTATION"
                ceResultBuffer.AddStringToResult(Results, "update type", "PROFILESTATION")
                If My_Update_Profile_Station IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(Results, My_Update_Profile_Station.ToList)
                Return Results
            Case "FEATURELINEXYZ"
                ceResultBuffer.AddStringToResult(Results, "update type", "FEATURELINEXYZ")
                If My_FeatureLine_XYZ IsNot Nothing Then ceResultBuffer.AddResultBufferToResult(Results, My_FeatureLine_XYZ.ToList)
                Return Results

        End Select

        ' Reached only for an unknown type, so callers get Nothing instead of an empty buffer and
        ' must check for it.
        Return Nothing

    End Function

    ''' <summary>
    ''' Forwards deletion to the wrapper; nothing happens when the wrapper is missing or the type is
    ''' unknown. The stored XML definition and broken flag are left unchanged.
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
            Case Else

        End Select

    End Sub

End Class
