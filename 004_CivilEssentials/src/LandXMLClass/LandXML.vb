Imports CivilEssentials.LandXMLClass

Namespace LandXMLClass
''' <summary>
''' Mapped as an anonymous type in the LandXML 1.2 namespace and usable as a document root.
''' IsNullable False means a root of Nothing is never written as an xsi:nil element. The same set of
''' attributes repeats on every class below: Serializable allows runtime serialization of the
''' private fields, and DebuggerStepThrough makes the debugger step over these accessors.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class StaEquation

    ''' <summary>
    ''' Each array entry is written as its own Feature child element directly under this element,
    ''' with no wrapper element. Nothing or an empty array writes no Feature elements, and a
    ''' document without them leaves this Nothing after reading.
    ''' </summary>
    Private featureField() As Feature

    ''' <summary>
    ''' staAhead has no Specified partner, so it is written on every serialization, as 0 when never
    ''' set. An input without the attribute reads back as 0.0, which cannot be told apart from an
    ''' explicit zero.
    ''' </summary>
    Private staAheadField As Double

    Private staBackField As Double

    ''' <summary>
    ''' Presence flag for staBackField. A Double cannot be Nothing, so this flag alone decides
    ''' whether staBack is written. Setting staBack to 1000.0 while this stays False writes no
    ''' staBack attribute at all.
    ''' </summary>
    Private staBackFieldSpecified As Boolean

    ''' <summary>
    ''' Like staAhead, this value is always written because no Specified flag goes with it.
    ''' </summary>
    Private staInternalField As Double

    Private staIncrementField As stationIncrementDirectionType

    ''' <summary>
    ''' Without this flag the enum field would always hold some member, the default one if never
    ''' set. While this stays False, staIncrement is left out on write; reading sets it True only
    ''' when the attribute is present.
    ''' </summary>
    Private staIncrementFieldSpecified As Boolean

    ''' <summary>
    ''' Reference-typed attributes need no flag: Nothing omits the attribute and an absent attribute
    ''' reads back as Nothing.
    ''' </summary>
    Private descField As String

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
    Public Property staAhead() As Double
        Get
            Return Me.staAheadField
        End Get
        Set(ByVal value As Double)
            Me.staAheadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property staBack() As Double
        Get
            Return Me.staBackField
        End Get
        Set(ByVal value As Double)
            Me.staBackField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer links it to staBack only
    ''' through the name pattern of the property name plus Specified, so renaming either property
    ''' silently breaks the pairing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property staBackSpecified() As Boolean
        Get
            Return Me.staBackFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.staBackFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property staInternal() As Double
        Get
            Return Me.staInternalField
        End Get
        Set(ByVal value As Double)
            Me.staInternalField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property staIncrement() As stationIncrementDirectionType
        Get
            Return Me.staIncrementField
        End Get
        Set(ByVal value As stationIncrementDirectionType)
            Me.staIncrementField = value
        End Set
    End Property

    ''' <summary>
    ''' Linked to staIncrement through the same name pattern, and hidden from the XML by XmlIgnore
    ''' in the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property staIncrementSpecified() As Boolean
        Get
            Return Me.staIncrementFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.staIncrementFieldSpecified = value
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
End Class

''' <summary>
''' Holds an ordered, mixed list of child elements plus optional start and end attributes. The child
''' element order is preserved through the Items and ItemsElementName arrays, which move in step.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class Superelevation

    ''' <summary>
    ''' Holds the child values in document order. Several element names share one .NET type, so an
    ''' entry's type alone cannot say which element it came from; the entry at the same index in
    ''' itemsElementNameField says it.
    ''' </summary>
    Private itemsField() As Object

    ''' <summary>
    ''' Parallel to itemsField: index i names the element for item i. Both arrays must be the same
    ''' length and in the same order whenever Items is written.
    ''' </summary>
    Private itemsElementNameField() As ItemsChoiceType2

    Private staStartField As Double

    ''' <summary>
    ''' Presence flag for staStart. staStart is written only when this is True, and it is set True
    ''' only when the attribute is read.
    ''' </summary>
    Private staStartFieldSpecified As Boolean

    Private staEndField As Double

    ''' <summary>
    ''' Presence flag for staEnd. It works the same way as the staStart flag, and each flag is
    ''' independent, so a range can carry a start without an end.
    ''' </summary>
    Private staEndFieldSpecified As Boolean

    ''' <summary>
    ''' XmlChoiceIdentifier ties Items to ItemsElementName. For example, Items = {12.5, 0.06} with
    ''' names FullSuperSta and FullSuperelev writes &lt;FullSuperSta&gt;12.5&lt;/FullSuperSta&gt;
    ''' then &lt;FullSuperelev&gt;0.06&lt;/FullSuperelev&gt;. Both values are Double, so only the
    ''' name array tells them apart. Reading fills both arrays together.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("AdverseSE", GetType(adverseSEType)), _
     System.Xml.Serialization.XmlElementAttribute("BeginRunoffSta", GetType(Nullable(Of Double))), _
     System.Xml.Serialization.XmlElementAttribute("BeginRunoutSta", GetType(Nullable(Of Double))), _
     System.Xml.Serialization.XmlElementAttribute("EndofRunoutSta", GetType(Nullable(Of Double))), _
     System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
     System.Xml.Serialization.XmlElementAttribute("FullSuperSta", GetType(Double)), _
     System.Xml.Serialization.XmlElementAttribute("FullSuperelev", GetType(Double)), _
     System.Xml.Serialization.XmlElementAttribute("RunoffSta", GetType(Nullable(Of Double))), _
     System.Xml.Serialization.XmlElementAttribute("StartofRunoutSta", GetType(Nullable(Of Double))), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As Object())
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore stops this array from being written as elements of its own. The serializer reads
    ''' it only through the choice identifier on Items, so its property name must stay
    ''' ItemsElementName to match.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"), _
     System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemsElementName() As ItemsChoiceType2()
        Get
            Return Me.itemsElementNameField
        End Get
        Set(ByVal value As ItemsChoiceType2())
            Me.itemsElementNameField = value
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

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property staStartSpecified() As Boolean
        Get
            Return Me.staStartFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.staStartFieldSpecified = value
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
End Class

''' <summary>
''' Records one amendment: a list of AmendmentItem children plus attributes for the dealing number,
''' the date and comments.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class Amendment

    ''' <summary>
    ''' Each entry becomes a separate AmendmentItem child element with no wrapper. Nothing writes
    ''' none.
    ''' </summary>
    Private amendmentItemField() As AmendmentItem

    Private dealingNumberField As String

    ''' <summary>
    ''' Value-typed, so presence is tracked in amendmentDateFieldSpecified. While the flag stays
    ''' False, the date is not written at all.
    ''' </summary>
    Private amendmentDateField As Date

    Private amendmentDateFieldSpecified As Boolean

    Private commentsField As String

    <System.Xml.Serialization.XmlElementAttribute("AmendmentItem")> _
    Public Property AmendmentItem() As AmendmentItem()
        Get
            Return Me.amendmentItemField
        End Get
        Set(ByVal value As AmendmentItem())
            Me.amendmentItemField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property dealingNumber() As String
        Get
            Return Me.dealingNumberField
        End Get
        Set(ByVal value As String)
            Me.dealingNumberField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date writes only the calendar date, for example 2001-05-30 with no time. Any time
    ''' of day stored here is dropped on a round trip.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")> _
    Public Property amendmentDate() As Date
        Get
            Return Me.amendmentDateField
        End Get
        Set(ByVal value As Date)
            Me.amendmentDateField = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set True along with amendmentDate, or the date is omitted from the output.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property amendmentDateSpecified() As Boolean
        Get
            Return Me.amendmentDateFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.amendmentDateFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property comments() As String
        Get
            Return Me.commentsField
        End Get
        Set(ByVal value As String)
            Me.commentsField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds three string attributes describing one renamed element. Each attribute is omitted when
''' Nothing and reads back as Nothing when absent, so no presence flags are needed.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class AmendmentItem

    Private elementNameField As String

    Private oldNameField As String

    Private newNameField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property elementName() As String
        Get
            Return Me.elementNameField
        End Get
        Set(ByVal value As String)
            Me.elementNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property oldName() As String
        Get
            Return Me.oldNameField
        End Get
        Set(ByVal value As String)
            Me.oldNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property newName() As String
        Get
            Return Me.newNameField
        End Get
        Set(ByVal value As String)
            Me.newNameField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds application metadata. Author children are read into typed objects, while unknown child
''' elements, free text and unknown attributes are kept raw so they survive a round trip.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class Application

    ''' <summary>
    ''' Mixed list: Author elements become Author objects, and any other element becomes a
    ''' System.Xml.XmlElement. Code walking this array must check each entry's type before casting.
    ''' </summary>
    Private itemsField() As Object

    ''' <summary>
    ''' Collects the text runs of this element. They are stored apart from itemsField, so their
    ''' original interleaving with child elements is not recorded.
    ''' </summary>
    Private textField() As String

    Private nameField As String

    Private descField As String

    Private manufacturerField As String

    Private versionField As String

    Private manufacturerURLField As String

    ''' <summary>
    ''' Written as a full xs:dateTime, because no DataType narrows it. Presence is tracked by
    ''' timeStampFieldSpecified.
    ''' </summary>
    Private timeStampField As Date

    Private timeStampFieldSpecified As Boolean

    ''' <summary>
    ''' Receives every attribute on the element that does not match a declared attribute property,
    ''' and writes them back out unchanged.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <summary>
    ''' XmlAnyElement with no name catches every unmatched child element. The XmlElement mapping for
    ''' Author takes priority, so Author children are still read as Author objects.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute(), _
     System.Xml.Serialization.XmlElementAttribute("Author", GetType(Author))> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As Object())
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlText on a String array makes each text node become one entry. An element with no text
    ''' leaves this Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String())
            Me.textField = value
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
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set(ByVal value As String)
            Me.descField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property manufacturer() As String
        Get
            Return Me.manufacturerField
        End Get
        Set(ByVal value As String)
            Me.manufacturerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set(ByVal value As String)
            Me.versionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property manufacturerURL() As String
        Get
            Return Me.manufacturerURLField
        End Get
        Set(ByVal value As String)
            Me.manufacturerURLField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property timeStamp() As Date
        Get
            Return Me.timeStampField
        End Get
        Set(ByVal value As Date)
            Me.timeStampField = value
        End Set
    End Property

    ''' <summary>
    ''' Must be True for timeStamp to be written. Reading sets it only when the attribute is
    ''' present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property timeStampSpecified() As Boolean
        Get
            Return Me.timeStampFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.timeStampFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAnyAttribute gathers undeclared attributes on read and re-emits them on write. Clearing
    ''' this array drops them from the output.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyAttributeAttribute()> _
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set(ByVal value As System.Xml.XmlAttribute())
            Me.anyAttrField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds author metadata as string attributes and an optional timestamp. All element content is
''' kept as raw nodes, so nothing inside the element is parsed into typed members.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class Author

    ''' <summary>
    ''' Holds text nodes and child elements together in document order, because the property carries
    ''' both XmlText and XmlAnyElement. Entries may be XmlText or XmlElement nodes, and callers must
    ''' check each node's type.
    ''' </summary>
    Private anyField() As System.Xml.XmlNode

    Private createdByField As String

    Private createdByEmailField As String

    Private companyField As String

    Private companyURLField As String

    ''' <summary>
    ''' Full dateTime value. It is written only when timeStampFieldSpecified is True.
    ''' </summary>
    Private timeStampField As Date

    Private timeStampFieldSpecified As Boolean

    ''' <summary>
    ''' Receives undeclared attributes, as Application.AnyAttr does, so they are preserved through a
    ''' read and write cycle.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    <System.Xml.Serialization.XmlTextAttribute(), _
     System.Xml.Serialization.XmlAnyElementAttribute()> _
    Public Property Any() As System.Xml.XmlNode()
        Get
            Return Me.anyField
        End Get
        Set(ByVal value As System.Xml.XmlNode())
            Me.anyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property createdBy() As String
        Get
            Return Me.createdByField
        End Get
        Set(ByVal value As String)
            Me.createdByField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property createdByEmail() As String
        Get
            Return Me.createdByEmailField
        End Get
        Set(ByVal value As String)
            Me.createdByEmailField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property company() As String
        Get
            Return Me.companyField
        End Get
        Set(ByVal value As String)
            Me.companyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property companyURL() As String
        Get
            Return Me.companyURLField
        End Get
        Set(ByVal value As String)
            Me.companyURLField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property timeStamp() As Date
        Get
            Return Me.timeStampField
        End Get
        Set(ByVal value As Date)
            Me.timeStampField = value
        End Set
    End Property

    ''' <summary>
    ''' Presence flag for timeStamp, paired with it by name and kept out of the XML by XmlIgnore.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property timeStampSpecified() As Boolean
        Get
            Return Me.timeStampFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.timeStampFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAnyAttributeAttribute()> _
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set(ByVal value As System.Xml.XmlAttribute())
            Me.anyAttrField = value
        End Set
    End Property
End Class

''' <summary>
''' Groups CgPoint elements and can nest further CgPoints groups to any depth. Code that gathers
''' every point must recurse through CgPoints1, not only read CgPoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class CgPoints

    ''' <summary>
    ''' Points directly in this group; points in nested groups are not included here.
    ''' </summary>
    Private cgPointField() As CgPoint

    ''' <summary>
    ''' Mapped to the element name CgPoints, although the property is named CgPoints1, so nested
    ''' groups read and write as &lt;CgPoints&gt; children. Each nested group has its own name,
    ''' state and zoneNumber attributes.
    ''' </summary>
    Private cgPoints1Field() As CgPoints

    Private featureField() As Feature

    Private descField As String

    Private nameField As String

    ''' <summary>
    ''' Value-typed enum. It is written only when stateFieldSpecified is True.
    ''' </summary>
    Private stateField As stateType

    Private stateFieldSpecified As Boolean

    Private codeField As String

    ''' <summary>
    ''' The schema type is positiveInteger, but the value is kept as a String. Callers must parse it
    ''' themselves to use it as a number.
    ''' </summary>
    Private zoneNumberField As String

    ''' <summary>
    ''' Optional enum attribute. dTMAttributeFieldSpecified controls whether it is written.
    ''' </summary>
    Private dTMAttributeField As DTMAttributeType

    Private dTMAttributeFieldSpecified As Boolean

    <System.Xml.Serialization.XmlElementAttribute("CgPoint")> _
    Public Property CgPoint() As CgPoint()
        Get
            Return Me.cgPointField
        End Get
        Set(ByVal value As CgPoint())
            Me.cgPointField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("CgPoints")> _
    Public Property CgPoints1() As CgPoints()
        Get
            Return Me.cgPoints1Field
        End Get
        Set(ByVal value As CgPoints())
            Me.cgPoints1Field = value
        End Set
    End Property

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

    ''' <summary>
    ''' The value is ignored on write unless stateSpecified is also True.
    ''' </summary>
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

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property code() As String
        Get
            Return Me.codeField
        End Get
        Set(ByVal value As String)
            Me.codeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="positiveInteger")> _
    Public Property zoneNumber() As String
        Get
            Return Me.zoneNumberField
        End Get
        Set(ByVal value As String)
            Me.zoneNumberField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property DTMAttribute() As DTMAttributeType
        Get
            Return Me.dTMAttributeField
        End Get
        Set(ByVal value As DTMAttributeType)
            Me.dTMAttributeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DTMAttributeSpecified() As Boolean
        Get
            Return Me.dTMAttributeFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.dTMAttributeFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' One coordinate geometry point. It adds these attributes to whatever PointType serializes. Its
''' optional numeric and enum attributes each come with a Specified flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class CgPoint
    Inherits PointType

    ''' <summary>
    ''' Plain string attribute, omitted when Nothing.
    ''' </summary>
    Private oIDField As String

    Private surveyOrderField As String

    ''' <summary>
    ''' Enum attribute that is written only when pntSurvFieldSpecified is True.
    ''' </summary>
    Private pntSurvField As survPntType

    Private pntSurvFieldSpecified As Boolean

    ''' <summary>
    ''' Kept as text under the positiveInteger schema type, as in CgPoints. The point's value is
    ''' independent of its group's zoneNumber, and nothing here copies one into the other.
    ''' </summary>
    Private zoneNumberField As String

    Private surveyHorizontalOrderField As String

    Private surveyVerticalOrderField As String

    ''' <summary>
    ''' Optional Double. Its presence is tracked by localUncertainityFieldSpecified, so 0.0 with the
    ''' flag False means the attribute is absent, not a zero uncertainty.
    ''' </summary>
    Private localUncertainityField As Double

    Private localUncertainityFieldSpecified As Boolean

    ''' <summary>
    ''' Optional Double governed by positionalUncertainityFieldSpecified. It behaves in the same way
    ''' as localUncertainityField.
    ''' </summary>
    Private positionalUncertainityField As Double

    Private positionalUncertainityFieldSpecified As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property oID() As String
        Get
            Return Me.oIDField
        End Get
        Set(ByVal value As String)
            Me.oIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surveyOrder() As String
        Get
            Return Me.surveyOrderField
        End Get
        Set(ByVal value As String)
            Me.surveyOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property pntSurv() As survPntType
        Get
            Return Me.pntSurvField
        End Get
        Set(ByVal value As survPntType)
            Me.pntSurvField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property pntSurvSpecified() As Boolean
        Get
            Return Me.pntSurvFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.pntSurvFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="positiveInteger")> _
    Public Property zoneNumber() As String
        Get
            Return Me.zoneNumberField
        End Get
        Set(ByVal value As String)
            Me.zoneNumberField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surveyHorizontalOrder() As String
        Get
            Return Me.surveyHorizontalOrderField
        End Get
        Set(ByVal value As String)
            Me.surveyHorizontalOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surveyVerticalOrder() As String
        Get
            Return Me.surveyVerticalOrderField
        End Get
        Set(ByVal value As String)
            Me.surveyVerticalOrderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property localUncertainity() As Double
        Get
            Return Me.localUncertainityField
        End Get
        Set(ByVal value As Double)
            Me.localUncertainityField = value
        End Set
    End Property

    ''' <summary>
    ''' Paired by name with localUncertainity, so both names must keep their current spelling for
    ''' the pairing to hold.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property localUncertainitySpecified() As Boolean
        Get
            Return Me.localUncertainityFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.localUncertainityFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property positionalUncertainity() As Double
        Get
            Return Me.positionalUncertainityField
        End Get
        Set(ByVal value As Double)
            Me.positionalUncertainityField = value
        End Set
    End Property

    ''' <summary>
    ''' Paired by name with positionalUncertainity. Set it True whenever a value should be written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property positionalUncertainitySpecified() As Boolean
        Get
            Return Me.positionalUncertainityFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.positionalUncertainityFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Describes a coordinate system. Most of its attributes are optional strings, omitted when
''' Nothing. It also carries an optional Start point, field notes, features, one unmodelled child
''' element and a rotation angle with its own presence flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class CoordinateSystem

    ''' <summary>
    ''' This property has no XmlElement attribute, so the element name is the property name Start,
    ''' in the LandXML namespace. Nothing writes no Start element.
    ''' </summary>
    Private startField As PointType

    Private fieldNoteField() As FieldNote

    Private featureField() As Feature

    ''' <summary>
    ''' A single XmlElement, not an array, captures an unmatched child element. It does not hold a
    ''' list of all of them.
    ''' </summary>
    Private anyField As System.Xml.XmlElement

    Private descField As String

    Private nameField As String

    ''' <summary>
    ''' Kept as an opaque string. Nothing here parses or checks it against any registry.
    ''' </summary>
    Private epsgCodeField As String

    Private ogcWktCodeField As String

    Private horizontalDatumField As String

    Private verticalDatumField As String

    Private ellipsoidNameField As String

    Private horizontalCoordinateSystemNameField As String

    Private geocentricCoordinateSystemNameField As String

    ''' <summary>
    ''' Typed as anyURI in the schema but held as a String, so no URI parsing happens in this class.
    ''' </summary>
    Private fileLocationField As String

    ''' <summary>
    ''' Optional Double that is written only when rotationAngleFieldSpecified is True. Its unit is
    ''' not defined by this class.
    ''' </summary>
    Private rotationAngleField As Double

    Private rotationAngleFieldSpecified As Boolean

    Private datumField As String

    Private fittedCoordinateSystemNameField As String

    Private compoundCoordinateSystemNameField As String

    Private localCoordinateSystemNameField As String

    Private geographicCoordinateSystemNameField As String

    Private projectedCoordinateSystemNameField As String

    Private verticalCoordinateSystemNameField As String

    Public Property Start() As PointType
        Get
            Return Me.startField
        End Get
        Set(ByVal value As PointType)
            Me.startField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("FieldNote")> _
    Public Property FieldNote() As FieldNote()
        Get
            Return Me.fieldNoteField
        End Get
        Set(ByVal value As FieldNote())
            Me.fieldNoteField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Feature")> _
    Public Property Feature() As Feature()
        Get
            Return Me.featureField
        End Get
        Set(ByVal value As Feature())
            Me.featureField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAnyElement on a single XmlElement, so only one unknown child element is kept in this
    ''' member.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyElementAttribute()> _
    Public Property Any() As System.Xml.XmlElement
        Get
            Return Me.anyField
        End Get
        Set(ByVal value As System.Xml.XmlElement)
            Me.anyField = value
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
    Public Property epsgCode() As String
        Get
            Return Me.epsgCodeField
        End Get
        Set(ByVal value As String)
            Me.epsgCodeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property ogcWktCode() As String
        Get
            Return Me.ogcWktCodeField
        End Get
        Set(ByVal value As String)
            Me.ogcWktCodeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property horizontalDatum() As String
        Get
            Return Me.horizontalDatumField
        End Get
        Set(ByVal value As String)
            Me.horizontalDatumField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property verticalDatum() As String
        Get
            Return Me.verticalDatumField
        End Get
        Set(ByVal value As String)
            Me.verticalDatumField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property ellipsoidName() As String
        Get
            Return Me.ellipsoidNameField
        End Get
        Set(ByVal value As String)
            Me.ellipsoidNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property horizontalCoordinateSystemName() As String
        Get
            Return Me.horizontalCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.horizontalCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property geocentricCoordinateSystemName() As String
        Get
            Return Me.geocentricCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.geocentricCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")> _
    Public Property fileLocation() As String
        Get
            Return Me.fileLocationField
        End Get
        Set(ByVal value As String)
            Me.fileLocationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property rotationAngle() As Double
        Get
            Return Me.rotationAngleField
        End Get
        Set(ByVal value As Double)
            Me.rotationAngleField = value
        End Set
    End Property

    ''' <summary>
    ''' Presence flag for rotationAngle. It must be True for the angle to reach the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property rotationAngleSpecified() As Boolean
        Get
            Return Me.rotationAngleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.rotationAngleFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property datum() As String
        Get
            Return Me.datumField
        End Get
        Set(ByVal value As String)
            Me.datumField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property fittedCoordinateSystemName() As String
        Get
            Return Me.fittedCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.fittedCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property compoundCoordinateSystemName() As String
        Get
            Return Me.compoundCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.compoundCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property localCoordinateSystemName() As String
        Get
            Return Me.localCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.localCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property geographicCoordinateSystemName() As String
        Get
            Return Me.geographicCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.geographicCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property projectedCoordinateSystemName() As String
        Get
            Return Me.projectedCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.projectedCoordinateSystemNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property verticalCoordinateSystemName() As String
        Get
            Return Me.verticalCoordinateSystemNameField
        End Get
        Set(ByVal value As String)
            Me.verticalCoordinateSystemNameField = value
        End Set
    End Property
End Class


''' <summary>
''' Names a feature dictionary and lists the DocFileRef elements it points to.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class FeatureDictionary

    ''' <summary>
    ''' Each entry becomes a DocFileRef child element with no wrapper. Nothing writes none.
    ''' </summary>
    Private docFileRefField() As DocFileRef

    Private nameField As String

    Private versionField As String

    <System.Xml.Serialization.XmlElementAttribute("DocFileRef")> _
    Public Property DocFileRef() As DocFileRef()
        Get
            Return Me.docFileRefField
        End Get
        Set(ByVal value As DocFileRef())
            Me.docFileRefField = value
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
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set(ByVal value As String)
            Me.versionField = value
        End Set
    End Property
End Class


''' <summary>
''' A grade model whose child Feature and GradeSurface elements keep their original relative order
''' in one array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class GradeModel

    ''' <summary>
    ''' Entries are Feature or GradeSurface objects. The two types differ, so the serializer picks
    ''' the element name from each entry's runtime type and needs no choice identifier array here.
    ''' </summary>
    Private itemsField() As Object

    Private descField As String

    Private nameField As String

    Private stateField As stateType

    Private stateFieldSpecified As Boolean

    ''' <summary>
    ''' Adding an object of any other type to Items makes serialization fail, because only these two
    ''' element types are mapped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
     System.Xml.Serialization.XmlElementAttribute("GradeSurface", GetType(GradeSurface))> _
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

    ''' <summary>
    ''' Must be True for state to be written. It is set after reading when the attribute is present.
    ''' </summary>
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
''' One surface within a grade model: ordered Feature, Start and Zones children plus reference
''' attributes. Several of these attributes hold lists of names.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
Public Class GradeSurface

    ''' <summary>
    ''' Mixed child list. Feature, PointType and Zones objects map to the Feature, Start and Zones
    ''' elements by type, and their document order is kept.
    ''' </summary>
    Private itemsField() As Object

    Private alignmentRefField As String

    Private stationAlignmentRefField As String

    ''' <summary>
    ''' This enum attribute has no Specified flag, so it is written on every serialization, as the
    ''' enum's default member if never set.
    ''' </summary>
    Private surfaceTypeField As zoneSurfaceType

    Private surfaceRefField As String

    ''' <summary>
    ''' An attribute on a String array becomes one whitespace-separated list. For example, {"a",
    ''' "b"} is written as surfaceRefs="a b", so a name containing a space reads back as two
    ''' entries.
    ''' </summary>
    Private surfaceRefsField() As String

    ''' <summary>
    ''' Serialized as a space-separated list in the same way as surfaceRefsField.
    ''' </summary>
    Private cgPointRefsField() As String

    Private nameField As String

    Private descField As String

    Private stateField As stateType

    Private stateFieldSpecified As Boolean

    ''' <summary>
    ''' Start maps to PointType here, so a CgPoint or another subclass placed in Items is written
    ''' under the Start name only if the serializer knows that subtype.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
     System.Xml.Serialization.XmlElementAttribute("Start", GetType(PointType)), _
     System.Xml.Serialization.XmlElementAttribute("Zones", GetType(Zones))> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As Object())
            Me.itemsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property alignmentRef() As String
        Get
            Return Me.alignmentRefField
        End Get
        Set(ByVal value As String)
            Me.alignmentRefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property stationAlignmentRef() As String
        Get
            Return Me.stationAlignmentRefField
        End Get
        Set(ByVal value As String)
            Me.stationAlignmentRefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surfaceType() As zoneSurfaceType
        Get
            Return Me.surfaceTypeField
        End Get
        Set(ByVal value As zoneSurfaceType)
            Me.surfaceTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surfaceRef() As String
        Get
            Return Me.surfaceRefField
        End Get
        Set(ByVal value As String)
            Me.surfaceRefField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property surfaceRefs() As String()
        Get
            Return Me.surfaceRefsField
        End Get
        Set(ByVal value As String())
            Me.surfaceRefsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property cgPointRefs() As String()
        Get
            Return Me.cgPointRefsField
        End Get
        Set(ByVal value As String())
            Me.cgPointRefsField = value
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
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set(ByVal value As String)
            Me.descField = value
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

    ''' <summary>
    ''' Paired by name with state. While it is False, state is left out of the output.
    ''' </summary>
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
End Namespace
