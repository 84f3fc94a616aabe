' Defines XmlSerializer mappings for a Curve element and three wrapper elements that each hold one
' nested geometry object. Curve stores one child element in a single Object whose element name,
' Center, End, Feature, PI or Start, comes from the companion ItemsElementName enum, because four
' of those names share the type PointType. Its many optional Double and enum attributes use
' ...Specified flags, while rot has none and is always written. Curve2, InSpiral and OutSpiral
' each add one element level around a Curve or a Spiral.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' Marks Curve as an anonymous element type that can also be the root element of a document.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Curve

        ''' <summary>
        ''' A single Object, not an array, so one Curve instance holds at most one of the Center,
        ''' End, Feature, PI or Start children at a time.
        ''' </summary>
        Private itemsField As Object

        ''' <summary>
        ''' Must agree with the runtime type of itemsField: a Feature object goes with the Feature
        ''' member, and a PointType goes with Center, End, PI or Start.
        ''' </summary>
        Private itemsElementNameField As ItemsChoiceType

        ''' <summary>
        ''' rot has no Specified flag, so every serialized Curve carries a rot attribute, which
        ''' holds the enum's zero value if it was never set.
        ''' </summary>
        Private rotField As clockwise

        ''' <summary>
        ''' chord, delta, external, midOrd, radius and tangent are stored independently; no member
        ''' derives one from another or checks that they agree.
        ''' </summary>
        Private chordField As Double

        Private chordFieldSpecified As Boolean

        ''' <summary>
        ''' crvType is written only when crvTypeSpecified is True.
        ''' </summary>
        Private crvTypeField As curveType

        Private crvTypeFieldSpecified As Boolean

        Private deltaField As Double

        Private deltaFieldSpecified As Boolean

        Private descField As String

        ''' <summary>
        ''' dirEnd and dirStart are optional directions; each is written only when its own Specified
        ''' flag is True.
        ''' </summary>
        Private dirEndField As Double

        Private dirEndFieldSpecified As Boolean

        Private dirStartField As Double

        Private dirStartFieldSpecified As Boolean

        Private externalField As Double

        Private externalFieldSpecified As Boolean

        Private lengthField As Double

        Private lengthFieldSpecified As Boolean

        Private midOrdField As Double

        Private midOrdFieldSpecified As Boolean

        Private nameField As String

        ''' <summary>
        ''' Example: radius = 150 with radiusSpecified True writes radius="150"; when a Curve is
        ''' read without a radius attribute, radiusSpecified stays False and radius stays 0.
        ''' </summary>
        Private radiusField As Double

        Private radiusFieldSpecified As Boolean

        ''' <summary>
        ''' staStart is written only when staStartSpecified is True; the value 0 with the flag True
        ''' is still written.
        ''' </summary>
        Private staStartField As Double

        Private staStartFieldSpecified As Boolean

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        Private tangentField As Double

        Private tangentFieldSpecified As Boolean

        ''' <summary>
        ''' oID and note are written only when they are not Nothing.
        ''' </summary>
        Private oIDField As String

        Private noteField As String

        ''' <summary>
        ''' Center, End, PI and Start all map to PointType, so the serializer reads ItemsElementName
        ''' to pick the name. For example, a PointType stored with ItemsElementName set to the PI
        ''' member is written as a PI element, and reading a Center element sets ItemsElementName to
        ''' the Center member.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Center", GetType(PointType)),
         System.Xml.Serialization.XmlElementAttribute("End", GetType(PointType)),
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
         System.Xml.Serialization.XmlElementAttribute("PI", GetType(PointType)),
         System.Xml.Serialization.XmlElementAttribute("Start", GetType(PointType)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As Object
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object)
                ' The setter stores the single chosen child element, or Nothing, as given.
                ' ItemsElementName names the element it is written as.
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this enum out of the XML; its only job is to tell the serializer which
        ''' element name Items is written as.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
         System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType)
                Me.itemsElementNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property rot() As clockwise
            Get
                Return Me.rotField
            End Get
            Set(ByVal value As clockwise)
                Me.rotField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property chord() As Double
            Get
                Return Me.chordField
            End Get
            Set(ByVal value As Double)
                Me.chordField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property chordSpecified() As Boolean
            Get
                Return Me.chordFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.chordFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property crvType() As curveType
            Get
                Return Me.crvTypeField
            End Get
            Set(ByVal value As curveType)
                Me.crvTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property crvTypeSpecified() As Boolean
            Get
                Return Me.crvTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.crvTypeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property delta() As Double
            Get
                Return Me.deltaField
            End Get
            Set(ByVal value As Double)
                Me.deltaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property deltaSpecified() As Boolean
            Get
                Return Me.deltaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.deltaFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property dirEnd() As Double
            Get
                Return Me.dirEndField
            End Get
            Set(ByVal value As Double)
                Me.dirEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property dirEndSpecified() As Boolean
            Get
                Return Me.dirEndFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dirEndFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property dirStart() As Double
            Get
                Return Me.dirStartField
            End Get
            Set(ByVal value As Double)
                Me.dirStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property dirStartSpecified() As Boolean
            Get
                Return Me.dirStartFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dirStartFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property external() As Double
            Get
                Return Me.externalField
            End Get
            Set(ByVal value As Double)
                Me.externalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property externalSpecified() As Boolean
            Get
                Return Me.externalFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.externalFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property lengthSpecified() As Boolean
            Get
                Return Me.lengthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lengthFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property midOrd() As Double
            Get
                Return Me.midOrdField
            End Get
            Set(ByVal value As Double)
                Me.midOrdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property midOrdSpecified() As Boolean
            Get
                Return Me.midOrdFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.midOrdFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property radius() As Double
            Get
                Return Me.radiusField
            End Get
            Set(ByVal value As Double)
                Me.radiusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property radiusSpecified() As Boolean
            Get
                Return Me.radiusFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.radiusFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.staStartFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property tangent() As Double
            Get
                Return Me.tangentField
            End Get
            Set(ByVal value As Double)
                Me.tangentField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property tangentSpecified() As Boolean
            Get
                Return Me.tangentFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.tangentFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set(ByVal value As String)
                Me.oIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set(ByVal value As String)
                Me.noteField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Curve2 has no attributes of its own: its Curve property carries no XML attribute, so it is
    ''' written as a child element named Curve and left out when Nothing.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Curve2

        Private curveField As Curve

        Public Property Curve() As Curve
            Get
                Return Me.curveField
            End Get
            Set(ByVal value As Curve)
                Me.curveField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' InSpiral wraps a Spiral the same way; InSpiral and OutSpiral have identical members and
    ''' differ only in their element names.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class InSpiral

        Private spiralField As Spiral

        Public Property Spiral() As Spiral
            Get
                Return Me.spiralField
            End Get
            Set(ByVal value As Spiral)
                Me.spiralField = value
            End Set
        End Property
    End Class


    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class OutSpiral

        ''' <summary>
        ''' Assigning the same Spiral to an InSpiral and an OutSpiral shares one object between
        ''' them, because the setter stores the reference rather than a copy.
        ''' </summary>
        Private spiralField As Spiral

        Public Property Spiral() As Spiral
            Get
                Return Me.spiralField
            End Get
            Set(ByVal value As Spiral)
                Me.spiralField = value
            End Set
        End Property
    End Class

End Namespace
