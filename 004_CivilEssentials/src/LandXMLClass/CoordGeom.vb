' Defines the XmlSerializer mappings for a CoordGeom element and two of its child types, Chain and
' IrregularLine, in the LandXML namespace. CoordGeom keeps its geometry children in one Object
' array whose element names follow the runtime type of each entry, so the sequence of Chain,
' Curve, IrregularLine, Line and Spiral elements in a document survives a round trip. Chain
' carries only attributes and text content, which is captured as a string array. IrregularLine
' carries Start and End points and one point list whose element name is chosen through a companion
' enum property. Optional value-type attributes use the ...Specified flag pattern throughout.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' Marks CoordGeom as an anonymous element type that can also be a document root; the debugger
    ''' and designer attributes only change how tools handle the class.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CoordGeom
        
        ''' <summary>
        ''' Holds the geometry entries in document order; Nothing or an empty array writes no
        ''' geometry elements.
        ''' </summary>
        Private itemsField() As Object
        
        ''' <summary>
        ''' Any number of Feature children, written after the geometry entries because members are
        ''' written in declaration order.
        ''' </summary>
        Private featureField() As Feature
        
        Private descField As String
        
        Private nameField As String
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        ''' <summary>
        ''' oID is written only when it is not Nothing.
        ''' </summary>
        Private oIDField As String
        
        ''' <summary>
        ''' Five element names map to five distinct types, so the serializer can choose each name
        ''' from the entry's type without a choice identifier. An entry whose type is not among
        ''' these five makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Chain", GetType(Chain)),  _
         System.Xml.Serialization.XmlElementAttribute("Curve", GetType(Curve)),  _
         System.Xml.Serialization.XmlElementAttribute("IrregularLine", GetType(IrregularLine)),  _
         System.Xml.Serialization.XmlElementAttribute("Line", GetType(Line)),  _
         System.Xml.Serialization.XmlElementAttribute("Spiral", GetType(Spiral))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                ' Stores the caller's array reference as it is; the entries are neither copied nor
                ' checked.
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' state is written only when stateSpecified is True, because a stateType value is never
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Written as a Chain element made only of attributes and text content; it has no child
    ''' elements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Chain
        
        Private nameField As String
        
        Private descField As String
        
        Private codeField As String
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        ''' <summary>
        ''' pointGeometry, DTMAttribute, role and status are enums, and each one is optional through
        ''' its own Specified flag.
        ''' </summary>
        Private pointGeometryField As pointGeometryType
        
        Private pointGeometryFieldSpecified As Boolean
        
        Private dTMAttributeField As DTMAttributeType
        
        Private dTMAttributeFieldSpecified As Boolean
        
        ''' <summary>
        ''' timeStamp is written in XML date-time form only when timeStampSpecified is True; a Date
        ''' can't be Nothing, so the flag is the only way to leave it out.
        ''' </summary>
        Private timeStampField As Date
        
        Private timeStampFieldSpecified As Boolean
        
        Private roleField As surveyRoleType
        
        Private roleFieldSpecified As Boolean
        
        ''' <summary>
        ''' Example: station = 250 with stationSpecified True writes station="250"; with the flag
        ''' False, the 250 stays in memory but is dropped from the XML.
        ''' </summary>
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        ''' <summary>
        ''' zone is written only when it is not Nothing.
        ''' </summary>
        Private zoneField As String
        
        Private statusField As observationStatusType
        
        Private statusFieldSpecified As Boolean
        
        ''' <summary>
        ''' Receives the character data of the Chain element rather than any attribute or child
        ''' element.
        ''' </summary>
        Private textField() As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pointGeometry() As pointGeometryType
            Get
                Return Me.pointGeometryField
            End Get
            Set
                Me.pointGeometryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pointGeometrySpecified() As Boolean
            Get
                Return Me.pointGeometryFieldSpecified
            End Get
            Set
                Me.pointGeometryFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DTMAttribute() As DTMAttributeType
            Get
                Return Me.dTMAttributeField
            End Get
            Set
                Me.dTMAttributeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DTMAttributeSpecified() As Boolean
            Get
                Return Me.dTMAttributeFieldSpecified
            End Get
            Set
                Me.dTMAttributeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property timeStamp() As Date
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property timeStampSpecified() As Boolean
            Get
                Return Me.timeStampFieldSpecified
            End Get
            Set
                Me.timeStampFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property role() As surveyRoleType
            Get
                Return Me.roleField
            End Get
            Set
                Me.roleField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property roleSpecified() As Boolean
            Get
                Return Me.roleFieldSpecified
            End Get
            Set
                Me.roleFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property zone() As String
            Get
                Return Me.zoneField
            End Get
            Set
                Me.zoneField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property status() As observationStatusType
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' On writing, the strings are emitted as text in array order with nothing placed between
        ''' them, so {"A", "B"} becomes the text AB, and any separator has to be part of the strings
        ''' themselves.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Written as an IrregularLine element with Start, End, point-list and Feature children, plus
    ''' attributes.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class IrregularLine
        
        ''' <summary>
        ''' Start and End carry no XML attributes, so the serializer writes them as child elements
        ''' named after the properties and leaves out any that is Nothing.
        ''' </summary>
        Private startField As PointType
        
        Private endField As PointType
        
        ''' <summary>
        ''' itemField holds the point-list text, and itemElementNameField records which of the two
        ''' list elements that text is written as; the two must be set together.
        ''' </summary>
        Private itemField As Object
        
        Private itemElementNameField As ItemChoiceType
        
        Private featureField() As Feature
        
        Private descField As String
        
        ''' <summary>
        ''' dir and length are optional Doubles; each is written only when its Specified flag is
        ''' True, so a value of 0 can be told apart from an absent attribute.
        ''' </summary>
        Private dirField As Double
        
        Private dirFieldSpecified As Boolean
        
        Private lengthField As Double
        
        Private lengthFieldSpecified As Boolean
        
        Private nameField As String
        
        ''' <summary>
        ''' staStart follows the same pattern and stays 0 with staStartSpecified False when the
        ''' attribute is absent on reading.
        ''' </summary>
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        Private oIDField As String
        
        Private sourceField As String
        
        Private noteField As String
        
        Public Property Start() As PointType
            Get
                Return Me.startField
            End Get
            Set
                Me.startField = value
            End Set
        End Property
        
        ''' <summary>
        ''' End is bracketed because it is a Visual Basic keyword; the XML element name is still
        ''' End.
        ''' </summary>
        Public Property [End]() As PointType
            Get
                Return Me.endField
            End Get
            Set
                Me.endField = value
            End Set
        End Property
        
        ''' <summary>
        ''' PntList2D and PntList3D both map to String, so the type of Item cannot pick the element
        ''' name. XmlChoiceIdentifier makes the serializer use ItemElementName for that: on writing,
        ''' the enum member named PntList2D or PntList3D selects the element, and on reading, the
        ''' serializer sets ItemElementName to match the element it found. Example: Item = "10 20 30
        ''' 40" with ItemElementName set to the PntList2D member writes a PntList2D element
        ''' containing that text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("PntList3D", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the choice value itself out of the XML; a string stored in Item with the
        ''' wrong member here is written under the wrong element name.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType
            Get
                Return Me.itemElementNameField
            End Get
            Set
                Me.itemElementNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dir() As Double
            Get
                Return Me.dirField
            End Get
            Set
                Me.dirField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dirSpecified() As Boolean
            Get
                Return Me.dirFieldSpecified
            End Get
            Set
                Me.dirFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set
                Me.lengthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property lengthSpecified() As Boolean
            Get
                Return Me.lengthFieldSpecified
            End Get
            Set
                Me.lengthFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' oID, source and note are plain string attributes, each written only when it is not
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property source() As String
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set
                Me.noteField = value
            End Set
        End Property
    End Class
End Namespace
