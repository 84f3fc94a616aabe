' Maps the LandXML 1.2 Zones element and its cross-section children onto classes that
' XmlSerializer reads and writes through properties backed by private fields. Zones holds one
' ordered, mixed list of Feature, Zone and ZoneHinge elements, and each Zone holds a mixed list of
' structure, cut/fill, material, slope and width entries that carry their own Feature children.
' ZoneCutFill, ZoneMaterial, ZoneSlope, ZoneWidth and ZoneHinge each cover a station range from
' staStart to staEnd. No member validates ranges, so a staEnd below staStart or a negative width
' is stored and written as given. Optional value-type attributes use ...Specified flags, while
' ZoneCrossSectStructure relies on DefaultValue attributes with matching field initializers.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' Root-capable class in the LandXML 1.2 namespace. Its children are kept in a single Object
    ''' array, so document order among Feature, Zone and ZoneHinge elements survives a round trip.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class Zones
        ''' <summary>
        ''' Declared as Object because the three child element kinds share no base type here, so
        ''' callers must test each entry's type, for example with TypeOf, before using it.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' There is no Specified flag, so the side attribute is always written. A new Zones that
        ''' never had side assigned writes the enum's zero member.
        ''' </summary>
        Private sideField As sideofRoadType

        Private descField As String

        Private nameField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' The serializer picks the element name from each entry's runtime type (a Feature becomes
        ''' &lt;Feature&gt;, a Zone becomes &lt;Zone&gt;), and when reading it picks the type from
        ''' the element name. Writing an entry of any other type makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("Zone", GetType(Zone)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneHinge", GetType(ZoneHinge))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property side() As sideofRoadType
            Get
                Return Me.sideField
            End Get
            Set(ByVal value As sideofRoadType)
                Me.sideField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One zone of a cross-section. The attributes give its station span, its start width and
    ''' vertical value, and optional end values, and Items holds the zone's detail children in
    ''' document order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class Zone
        ''' <summary>
        ''' Mixed list, like Zones.Items. The six XmlElement attributes on Items list the only types
        ''' that can be written.
        ''' </summary>
        Private itemsField() As Object

        Private descField As String

        Private nameField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' Plain Integer with no Specified flag, so it is always written. An unset priority appears
        ''' as priority="0".
        ''' </summary>
        Private priorityField As Integer

        Private categoryField As zoneCategoryType

        ''' <summary>
        ''' staStart, startWidth, startVertValue and startVertType have no Specified flags, so each
        ''' is written on every save. Unassigned they appear as 0 or as the enum's zero member, not
        ''' omitted.
        ''' </summary>
        Private staStartField As Double

        Private staEndField As Double

        ''' <summary>
        ''' When False the staEnd attribute is dropped. Example: staEnd = 150.0 with staEndSpecified
        ''' False writes no staEnd, and reading that back gives staEnd 0 with the flag False, so
        ''' code reading staEnd must check the flag first.
        ''' </summary>
        Private staEndFieldSpecified As Boolean

        Private startWidthField As Double

        Private startVertValueField As Double

        Private startVertTypeField As zoneVertType

        Private endWidthField As Double

        ''' <summary>
        ''' The end side is optional piece by piece: endWidth, endVertValue and endVertType each
        ''' have their own flag, so any mix of them can be present, and a caller must set each flag
        ''' it needs.
        ''' </summary>
        Private endWidthFieldSpecified As Boolean

        Private endVertValueField As Double

        Private endVertValueFieldSpecified As Boolean

        Private endVertTypeField As zoneVertType

        Private endVertTypeFieldSpecified As Boolean

        ''' <summary>
        ''' Each entry's runtime type must be one of the six listed classes. Order is kept, so a
        ''' ZoneWidth followed by a ZoneSlope is written and read back in that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneCrossSectStructure", GetType(ZoneCrossSectStructure)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneCutFill", GetType(ZoneCutFill)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneMaterial", GetType(ZoneMaterial)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneSlope", GetType(ZoneSlope)), _
         System.Xml.Serialization.XmlElementAttribute("ZoneWidth", GetType(ZoneWidth))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' No range is enforced here; negative values are stored and written as given.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property priority() As Integer
            Get
                Return Me.priorityField
            End Get
            Set(ByVal value As Integer)
                Me.priorityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property category() As zoneCategoryType
            Get
                Return Me.categoryField
            End Get
            Set(ByVal value As zoneCategoryType)
                Me.categoryField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.staEndFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startWidth() As Double
            Get
                Return Me.startWidthField
            End Get
            Set(ByVal value As Double)
                Me.startWidthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startVertValue() As Double
            Get
                Return Me.startVertValueField
            End Get
            Set(ByVal value As Double)
                Me.startVertValueField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startVertType() As zoneVertType
            Get
                Return Me.startVertTypeField
            End Get
            Set(ByVal value As zoneVertType)
                Me.startVertTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endWidth() As Double
            Get
                Return Me.endWidthField
            End Get
            Set(ByVal value As Double)
                Me.endWidthField = value
            End Set
        End Property

        ''' <summary>
        ''' Example: endWidth = 3.5 with endWidthSpecified True writes endWidth="3.5". With the flag
        ''' False the attribute is left out whatever endWidth holds.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property endWidthSpecified() As Boolean
            Get
                Return Me.endWidthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endWidthFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endVertValue() As Double
            Get
                Return Me.endVertValueField
            End Get
            Set(ByVal value As Double)
                Me.endVertValueField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property endVertValueSpecified() As Boolean
            Get
                Return Me.endVertValueFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endVertValueFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endVertType() As zoneVertType
            Get
                Return Me.endVertTypeField
            End Get
            Set(ByVal value As zoneVertType)
                Me.endVertTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property endVertTypeSpecified() As Boolean
            Get
                Return Me.endVertTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endVertTypeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A structure placed in the cross-section, described by a 2D point list, connection points and
    ''' offsets. Most of its attributes default through DefaultValue and field initializers rather
    ''' than Specified flags.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneCrossSectStructure
        ''' <summary>
        ''' Only element-valued member without an Xml attribute, so the serializer writes it as a
        ''' &lt;PntList2D&gt; child element named after the property, with the string content
        ''' unparsed.
        ''' </summary>
        Private pntList2DField As String

        Private featureField() As Feature

        Private nameField As String

        ''' <summary>
        ''' Both arrays start as Nothing, and no member checks their length.
        ''' </summary>
        Private innerConnectPntField() As Double

        Private outerConnectPntField() As Double

        ''' <summary>
        ''' The initializers match the DefaultValue attributes on the properties. The serializer
        ''' never writes a value equal to its declared default and does not apply defaults when
        ''' reading, so these initializers are what give an omitted attribute its default value
        ''' after a read.
        ''' </summary>
        Private offsetModeField As zoneOffsetType = zoneOffsetType.zone

        ''' <summary>
        ''' Example: startOffset left at 0 writes no startOffset attribute, and reading gives 0
        ''' again from this initializer. Set to 2.5, it is written as startOffset="2.5".
        ''' </summary>
        Private startOffsetField As Double = 0

        Private startOffsetElevField As Double = 0

        Private endOffsetField As Double = 0

        Private endOffsetElevField As Double = 0

        ''' <summary>
        ''' transition and placement start as parallel and dependent through these initializers, so
        ''' an element read without those attributes comes back with these members.
        ''' </summary>
        Private transitionField As zoneTransitionType = zoneTransitionType.parallel

        Private placementField As zonePlacementType = zonePlacementType.dependent

        Private catalogReferenceField As String

        ''' <summary>
        ''' Public with no Xml attribute, so it is still serialized, as a child element rather than
        ''' an attribute.
        ''' </summary>
        Public Property PntList2D() As String
            Get
                Return Me.pntList2DField
            End Get
            Set(ByVal value As String)
                Me.pntList2DField = value
            End Set
        End Property

        ''' <summary>
        ''' Repeated &lt;Feature&gt; children written directly inside the structure element with no
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' An array property marked XmlAttribute is written as one attribute holding the values
        ''' separated by spaces. For example {12.5, 3.0} becomes innerConnectPnt="12.5 3", and
        ''' reading splits that text back into two Doubles.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property innerConnectPnt() As Double()
            Get
                Return Me.innerConnectPntField
            End Get
            Set(ByVal value As Double())
                Me.innerConnectPntField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property outerConnectPnt() As Double()
            Get
                Return Me.outerConnectPntField
            End Get
            Set(ByVal value As Double())
                Me.outerConnectPntField = value
            End Set
        End Property

        ''' <summary>
        ''' Because the value equals the DefaultValue, offsetMode is omitted while it is zone and
        ''' written only for other members.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(zoneOffsetType.zone)> _
        Public Property offsetMode() As zoneOffsetType
            Get
                Return Me.offsetModeField
            End Get
            Set(ByVal value As zoneOffsetType)
                Me.offsetModeField = value
            End Set
        End Property

        ''' <summary>
        ''' startOffset, startOffsetElev, endOffset and endOffsetElev share the same default of 0R,
        ''' so any of them that is 0 is not written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0R)> _
        Public Property startOffset() As Double
            Get
                Return Me.startOffsetField
            End Get
            Set(ByVal value As Double)
                Me.startOffsetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0R)> _
        Public Property startOffsetElev() As Double
            Get
                Return Me.startOffsetElevField
            End Get
            Set(ByVal value As Double)
                Me.startOffsetElevField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0R)> _
        Public Property endOffset() As Double
            Get
                Return Me.endOffsetField
            End Get
            Set(ByVal value As Double)
                Me.endOffsetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0R)> _
        Public Property endOffsetElev() As Double
            Get
                Return Me.endOffsetElevField
            End Get
            Set(ByVal value As Double)
                Me.endOffsetElevField = value
            End Set
        End Property

        ''' <summary>
        ''' The field initializer, not this attribute, sets the starting value of parallel.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property transition() As zoneTransitionType
            Get
                Return Me.transitionField
            End Get
            Set(ByVal value As zoneTransitionType)
                Me.transitionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property placement() As zonePlacementType
            Get
                Return Me.placementField
            End Get
            Set(ByVal value As zonePlacementType)
                Me.placementField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType anyURI marks the attribute's schema type. The value stays a String here and is
        ''' written as given.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")> _
        Public Property catalogReference() As String
            Get
                Return Me.catalogReferenceField
            End Get
            Set(ByVal value As String)
                Me.catalogReferenceField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Cut and fill slopes over a station span. The span's ends are always written, while each
    ''' slope is written only when its flag is set, so a span can carry a cut slope, a fill slope,
    ''' both or neither.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneCutFill
        ''' <summary>
        ''' Named Items but typed as Feature(), so unlike Zone.Items it holds Feature children only.
        ''' </summary>
        Private itemsField() As Feature

        Private staStartField As Double

        Private staEndField As Double

        ''' <summary>
        ''' Stored as a plain Double; nothing here defines or converts the ratio form it uses.
        ''' </summary>
        Private cutSlopeField As Double

        ''' <summary>
        ''' Example: cutSlope = 2 with this flag True writes cutSlope="2". If only
        ''' fillSlopeSpecified is True, only fillSlope is written.
        ''' </summary>
        Private cutSlopeFieldSpecified As Boolean

        Private fillSlopeField As Double

        Private fillSlopeFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Feature())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property cutSlope() As Double
            Get
                Return Me.cutSlopeField
            End Get
            Set(ByVal value As Double)
                Me.cutSlopeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property cutSlopeSpecified() As Boolean
            Get
                Return Me.cutSlopeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.cutSlopeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property fillSlope() As Double
            Get
                Return Me.fillSlopeField
            End Get
            Set(ByVal value As Double)
                Me.fillSlopeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property fillSlopeSpecified() As Boolean
            Get
                Return Me.fillSlopeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.fillSlopeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A material over a station span. All three attributes are value types with no flags, so each
    ''' one appears on every written element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneMaterial
        Private itemsField() As Feature

        Private staStartField As Double

        Private staEndField As Double

        ''' <summary>
        ''' Always written. An unassigned material writes the zoneMaterialType zero member, and text
        ''' that matches no member fails on read.
        ''' </summary>
        Private materialField As zoneMaterialType

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Feature())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property material() As zoneMaterialType
            Get
                Return Me.materialField
            End Get
            Set(ByVal value As zoneMaterialType)
                Me.materialField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A vertical slope change over a station span, with an optional parabolic section. The start
    ''' value and type are optional, the end value and type are always written, and the parabolic
    ''' limits each have their own flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneSlope
        Private itemsField() As Feature

        Private staStartField As Double

        Private staEndField As Double

        Private startVertValueField As Double

        ''' <summary>
        ''' startVertValue and startVertType have separate flags, so one can be written without the
        ''' other. Code that reads them must check each flag.
        ''' </summary>
        Private startVertValueFieldSpecified As Boolean

        Private startVertTypeField As zoneVertType

        Private startVertTypeFieldSpecified As Boolean

        ''' <summary>
        ''' There is no Specified flag, so endVertValue and endVertType are written on every save,
        ''' as 0 and the zero enum member when unassigned.
        ''' </summary>
        Private endVertValueField As Double

        Private endVertTypeField As zoneVertType

        ''' <summary>
        ''' Example: parabolicStartStation = 100 and parabolicEndStation = 140 with both flags True
        ''' write both attributes. If a flag is left False, that station is dropped and reads back
        ''' as 0.
        ''' </summary>
        Private parabolicStartStationField As Double

        Private parabolicStartStationFieldSpecified As Boolean

        Private parabolicEndStationField As Double

        Private parabolicEndStationFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Feature())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startVertValue() As Double
            Get
                Return Me.startVertValueField
            End Get
            Set(ByVal value As Double)
                Me.startVertValueField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property startVertValueSpecified() As Boolean
            Get
                Return Me.startVertValueFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.startVertValueFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startVertType() As zoneVertType
            Get
                Return Me.startVertTypeField
            End Get
            Set(ByVal value As zoneVertType)
                Me.startVertTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property startVertTypeSpecified() As Boolean
            Get
                Return Me.startVertTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.startVertTypeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endVertValue() As Double
            Get
                Return Me.endVertValueField
            End Get
            Set(ByVal value As Double)
                Me.endVertValueField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endVertType() As zoneVertType
            Get
                Return Me.endVertTypeField
            End Get
            Set(ByVal value As zoneVertType)
                Me.endVertTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property parabolicStartStation() As Double
            Get
                Return Me.parabolicStartStationField
            End Get
            Set(ByVal value As Double)
                Me.parabolicStartStationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property parabolicStartStationSpecified() As Boolean
            Get
                Return Me.parabolicStartStationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.parabolicStartStationFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property parabolicEndStation() As Double
            Get
                Return Me.parabolicEndStationField
            End Get
            Set(ByVal value As Double)
                Me.parabolicEndStationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property parabolicEndStationSpecified() As Boolean
            Get
                Return Me.parabolicEndStationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.parabolicEndStationFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A width change over a station span. startWidth is always written, and endWidth only when
    ''' endWidthSpecified is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneWidth
        Private itemsField() As Feature

        Private staStartField As Double

        Private staEndField As Double

        ''' <summary>
        ''' The value is stored as given, with no check for negative or zero widths.
        ''' </summary>
        Private startWidthField As Double

        ''' <summary>
        ''' Example: startWidth 3.0 with endWidth 4.5 and the flag True writes both widths. With the
        ''' flag False only startWidth="3" is written, and endWidth reads back as 0.
        ''' </summary>
        Private endWidthField As Double

        Private endWidthFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Feature())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startWidth() As Double
            Get
                Return Me.startWidthField
            End Get
            Set(ByVal value As Double)
                Me.startWidthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endWidth() As Double
            Get
                Return Me.endWidthField
            End Get
            Set(ByVal value As Double)
                Me.endWidthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property endWidthSpecified() As Boolean
            Get
                Return Me.endWidthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endWidthFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A hinge over a station span that is a direct child of Zones rather than of a Zone. All of
    ''' its attributes are value types with no flags, so each is always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class ZoneHinge
        Private itemsField() As Feature

        Private staStartField As Double

        Private staEndField As Double

        ''' <summary>
        ''' Always written. An unassigned hingeType writes the zoneHingeType zero member, and
        ''' unknown text fails on read.
        ''' </summary>
        Private hingeTypeField As zoneHingeType

        ''' <summary>
        ''' Plain Integer, written as 0 when unset. No member here looks it up or checks it against
        ''' any Zone.
        ''' </summary>
        Private zonePriorityRefField As Integer

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Feature())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set(ByVal value As Double)
                Me.staEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property hingeType() As zoneHingeType
            Get
                Return Me.hingeTypeField
            End Get
            Set(ByVal value As zoneHingeType)
                Me.hingeTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property zonePriorityRef() As Integer
            Get
                Return Me.zonePriorityRefField
            End Get
            Set(ByVal value As Integer)
                Me.zonePriorityRefField = value
            End Set
        End Property
    End Class

End Namespace
