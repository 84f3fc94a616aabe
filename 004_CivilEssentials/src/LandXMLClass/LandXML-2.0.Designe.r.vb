' Defines data classes that XmlSerializer maps to and from elements of the LandXML 1.2 namespace:
' GPS antenna and receiver details, instrument and laser details, instrument corrections, control
' checks, observation groups, backsights and reduced horizontal positions. No class has logic:
' each property only reads or writes a private backing field, and the XML shape comes entirely
' from the attributes on the classes and properties. XmlAttribute properties become attributes
' named exactly after the property, and untagged object properties become child elements. Each
' Items array holds a mixed, ordered run of child elements in which the element name picks the
' .NET type. Optional value-type attributes are paired with an XmlIgnore'd ...Specified flag that
' controls whether the attribute is written and records whether it was read.
Namespace LandXMLClass
''' <summary>
''' These class attributes recur on every class below. AnonymousType marks the schema type as
''' defined inline in its element rather than under a name of its own. XmlRoot lets an instance be
''' serialized or deserialized as a whole document's root element, not only nested inside a parent,
''' and IsNullable:=false means no xsi:nil form is produced for it. DebuggerStepThrough makes the
''' debugger step over these accessors instead of into them.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class GPSAntennaDetails
    
    ''' <summary>
    ''' Backs Items. Nothing means no child elements are written. On read, the serializer fills it
    ''' with one entry per Feature, FieldNote or Monument child in document order, so entries of the
    ''' three types can be interleaved.
    ''' </summary>
    Private itemsField() As Object
    
    Private idField As String
    
    Private manufacturerField As String
    
    Private modelField As String
    
    Private serialNumberField As String
    
    ''' <summary>
    ''' latitudeField and latitudeFieldSpecified travel as a pair because a Double cannot be
    ''' Nothing, so 0.0 would look the same as a missing attribute. The flag starts False, so a new
    ''' instance writes no latitude even after latitude is assigned, until latitudeSpecified is also
    ''' set True. The other Double fields below follow the same scheme.
    ''' </summary>
    Private latitudeField As Double
    
    Private latitudeFieldSpecified As Boolean
    
    Private longitudeField As Double
    
    Private longitudeFieldSpecified As Boolean
    
    Private altitudeField As Double
    
    Private altitudeFieldSpecified As Boolean
    
    Private ellipsiodalHeightField As Double
    
    Private ellipsiodalHeightFieldSpecified As Boolean
    
    Private orthometricHeightField As Double
    
    Private orthometricHeightFieldSpecified As Boolean
    
    ''' <summary>
    ''' Each XmlElement attribute binds one element name to one type. On write, the runtime type of
    ''' each array entry picks the element name: an array holding a Monument then a Feature writes a
    ''' Monument element followed by a Feature element. An entry whose type is none of the three
    ''' listed cannot be matched, and serialization fails.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),  _
     System.Xml.Serialization.XmlElementAttribute("Monument", GetType(Monument))>  _
    Public Property Items() As Object()
        Get
            ' Returns the stored array itself, not a copy, so a caller that changes an entry of
            ' the returned array changes this object's content.
            Return Me.itemsField
        End Get
        Set
            ' Keeps the caller's array reference as is, so later edits made through the caller's
            ' variable are seen here as well.
            Me.itemsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Maps to the schema's xs:ID type. Other elements point at such values through IDREF-typed
    ''' attributes like setupID, which the serializer keeps as plain strings and does not resolve,
    ''' so matching an id to its object is up to the caller.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    ''' <summary>
    ''' String attributes need no Specified flag: a value of Nothing already means the attribute is
    ''' left out on write, and a missing attribute leaves the property Nothing on read.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property manufacturer() As String
        Get
            Return Me.manufacturerField
        End Get
        Set
            Me.manufacturerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property model() As String
        Get
            Return Me.modelField
        End Get
        Set
            Me.modelField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property serialNumber() As String
        Get
            Return Me.serialNumberField
        End Get
        Set
            Me.serialNumberField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written with XML's culture-independent number format, so 45.5 becomes "45.5" even where the
    ''' current culture uses a decimal comma. Text that is not a valid xs:double makes
    ''' deserialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property latitude() As Double
        Get
            Return Me.latitudeField
        End Get
        Set
            Me.latitudeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlSerializer recognises the name pattern &lt;member&gt;Specified. On write it emits
    ''' latitude only while this flag is True, and on read it sets the flag True when the attribute
    ''' is present. XmlIgnore keeps the flag itself out of the XML. Assigning latitude does not
    ''' touch this flag, so callers must set both.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property latitudeSpecified() As Boolean
        Get
            Return Me.latitudeFieldSpecified
        End Get
        Set
            Me.latitudeFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property longitude() As Double
        Get
            Return Me.longitudeField
        End Get
        Set
            Me.longitudeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property longitudeSpecified() As Boolean
        Get
            Return Me.longitudeFieldSpecified
        End Get
        Set
            Me.longitudeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' altitude, ellipsiodalHeight and orthometricHeight are three independent values. This class
    ''' stores each as given and never derives one from another.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property altitude() As Double
        Get
            Return Me.altitudeField
        End Get
        Set
            Me.altitudeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property altitudeSpecified() As Boolean
        Get
            Return Me.altitudeFieldSpecified
        End Get
        Set
            Me.altitudeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The XML attribute name is taken verbatim from the property name, ellipsiodalHeight. Only an
    ''' attribute spelled exactly that way binds; an attribute with any other spelling is skipped on
    ''' read, and the value stays 0 with its flag False.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property ellipsiodalHeight() As Double
        Get
            Return Me.ellipsiodalHeightField
        End Get
        Set
            Me.ellipsiodalHeightField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Reading a document that carries ellipsiodalHeight sets this True. Writing that object back
    ''' then reproduces the attribute, so a round trip keeps the attribute's presence as well as its
    ''' value.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ellipsiodalHeightSpecified() As Boolean
        Get
            Return Me.ellipsiodalHeightFieldSpecified
        End Get
        Set
            Me.ellipsiodalHeightFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property orthometricHeight() As Double
        Get
            Return Me.orthometricHeightField
        End Get
        Set
            Me.orthometricHeightField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property orthometricHeightSpecified() As Boolean
        Get
            Return Me.orthometricHeightFieldSpecified
        End Get
        Set
            Me.orthometricHeightFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Has the same shape as GPSAntennaDetails without the position and height pairs. Its Items maps
''' only Feature and FieldNote, so a Monument child under this element is not placed in Items on
''' read.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class GPSReceiverDetails
    
    Private itemsField() As Object
    
    Private idField As String
    
    Private manufacturerField As String
    
    Private modelField As String
    
    Private serialNumberField As String
    
    ''' <summary>
    ''' Listing only two types means a Monument object placed in this array cannot be written and
    ''' makes serialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property manufacturer() As String
        Get
            Return Me.manufacturerField
        End Get
        Set
            Me.manufacturerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property model() As String
        Get
            Return Me.modelField
        End Get
        Set
            Me.modelField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property serialNumber() As String
        Get
            Return Me.serialNumberField
        End Get
        Set
            Me.serialNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds instrument settings as optional Double attributes, each with its own Specified flag, plus
''' an optional nested Corrections element and Feature or FieldNote children.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class InstrumentDetails
    
    ''' <summary>
    ''' Nothing here means no Corrections child is written. On read it stays Nothing unless the
    ''' element has a Corrections child.
    ''' </summary>
    Private correctionsField As Corrections
    
    Private itemsField() As Object
    
    Private idField As String
    
    Private edmAccuracyConstantField As Double
    
    Private edmAccuracyConstantFieldSpecified As Boolean
    
    Private edmAccuracyppmField As Double
    
    Private edmAccuracyppmFieldSpecified As Boolean
    
    Private edmVertOffsetField As Double
    
    Private edmVertOffsetFieldSpecified As Boolean
    
    Private horizAnglePrecisionField As Double
    
    Private horizAnglePrecisionFieldSpecified As Boolean
    
    Private manufacturerField As String
    
    Private modelField As String
    
    Private serialNumberField As String
    
    Private zenithAnglePrecisionField As Double
    
    Private zenithAnglePrecisionFieldSpecified As Boolean
    
    Private carrierWavelengthField As Double
    
    Private carrierWavelengthFieldSpecified As Boolean
    
    Private refractiveIndexField As Double
    
    Private refractiveIndexFieldSpecified As Boolean
    
    Private horizCollimationField As Double
    
    Private horizCollimationFieldSpecified As Boolean
    
    Private vertCollimationField As Double
    
    Private vertCollimationFieldSpecified As Boolean
    
    Private stadiaFactorField As Double
    
    Private stadiaFactorFieldSpecified As Boolean
    
    ''' <summary>
    ''' There is no XmlElement attribute, so the child element takes the property's name,
    ''' Corrections, and is read and written through the Corrections class defined further down.
    ''' </summary>
    Public Property Corrections() As Corrections
        Get
            Return Me.correctionsField
        End Get
        Set
            Me.correctionsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    ''' <summary>
    ''' edmAccuracyConstant and edmAccuracyppm are separate, independently flagged attributes. The
    ''' class stores both as given and never combines them, so any accuracy formula built on them
    ''' lives with the caller.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property edmAccuracyConstant() As Double
        Get
            Return Me.edmAccuracyConstantField
        End Get
        Set
            Me.edmAccuracyConstantField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property edmAccuracyConstantSpecified() As Boolean
        Get
            Return Me.edmAccuracyConstantFieldSpecified
        End Get
        Set
            Me.edmAccuracyConstantFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' With edmAccuracyppm set to 2 but edmAccuracyppmSpecified left False, the attribute is not
    ''' written at all, and a reader of that XML gets 0 with the flag False.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property edmAccuracyppm() As Double
        Get
            Return Me.edmAccuracyppmField
        End Get
        Set
            Me.edmAccuracyppmField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property edmAccuracyppmSpecified() As Boolean
        Get
            Return Me.edmAccuracyppmFieldSpecified
        End Get
        Set
            Me.edmAccuracyppmFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property edmVertOffset() As Double
        Get
            Return Me.edmVertOffsetField
        End Get
        Set
            Me.edmVertOffsetField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property edmVertOffsetSpecified() As Boolean
        Get
            Return Me.edmVertOffsetFieldSpecified
        End Get
        Set
            Me.edmVertOffsetFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizAnglePrecision() As Double
        Get
            Return Me.horizAnglePrecisionField
        End Get
        Set
            Me.horizAnglePrecisionField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property horizAnglePrecisionSpecified() As Boolean
        Get
            Return Me.horizAnglePrecisionFieldSpecified
        End Get
        Set
            Me.horizAnglePrecisionFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Attributes are not tied to field order, so declaring manufacturer between the Double pairs
    ''' has no effect on the XML. The serializer simply writes whichever attributes are present.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property manufacturer() As String
        Get
            Return Me.manufacturerField
        End Get
        Set
            Me.manufacturerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property model() As String
        Get
            Return Me.modelField
        End Get
        Set
            Me.modelField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property serialNumber() As String
        Get
            Return Me.serialNumberField
        End Get
        Set
            Me.serialNumberField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property zenithAnglePrecision() As Double
        Get
            Return Me.zenithAnglePrecisionField
        End Get
        Set
            Me.zenithAnglePrecisionField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property zenithAnglePrecisionSpecified() As Boolean
        Get
            Return Me.zenithAnglePrecisionFieldSpecified
        End Get
        Set
            Me.zenithAnglePrecisionFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' No range check is made on this or the other Doubles: negative values, NaN and infinities are
    ''' stored and written as given. The serializer writes NaN and infinities as NaN, INF and -INF.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property carrierWavelength() As Double
        Get
            Return Me.carrierWavelengthField
        End Get
        Set
            Me.carrierWavelengthField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property carrierWavelengthSpecified() As Boolean
        Get
            Return Me.carrierWavelengthFieldSpecified
        End Get
        Set
            Me.carrierWavelengthFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' refractiveIndex is kept here as an instrument attribute, independent of the refraction
    ''' values in Corrections. Nothing in these classes links the two.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property refractiveIndex() As Double
        Get
            Return Me.refractiveIndexField
        End Get
        Set
            Me.refractiveIndexField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property refractiveIndexSpecified() As Boolean
        Get
            Return Me.refractiveIndexFieldSpecified
        End Get
        Set
            Me.refractiveIndexFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizCollimation() As Double
        Get
            Return Me.horizCollimationField
        End Get
        Set
            Me.horizCollimationField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property horizCollimationSpecified() As Boolean
        Get
            Return Me.horizCollimationFieldSpecified
        End Get
        Set
            Me.horizCollimationFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property vertCollimation() As Double
        Get
            Return Me.vertCollimationField
        End Get
        Set
            Me.vertCollimationField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vertCollimationSpecified() As Boolean
        Get
            Return Me.vertCollimationFieldSpecified
        End Get
        Set
            Me.vertCollimationFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' stadiaFactor is stored and written unchanged. This class applies no scaling with it.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property stadiaFactor() As Double
        Get
            Return Me.stadiaFactorField
        End Get
        Set
            Me.stadiaFactorField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property stadiaFactorSpecified() As Boolean
        Get
            Return Me.stadiaFactorFieldSpecified
        End Get
        Set
            Me.stadiaFactorFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Corrections is reached as the Corrections child of InstrumentDetails and, through XmlRoot, can
''' also be a document root of its own. Its content is optional numeric and Boolean settings plus
''' Feature or FieldNote children.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class Corrections
    
    Private itemsField() As Object
    
    Private refractionCoefficientField As Double
    
    Private refractionCoefficientFieldSpecified As Boolean
    
    ''' <summary>
    ''' Even a Boolean needs a Specified flag here, because otherwise False and an absent attribute
    ''' could not be told apart. When written, the value appears as "true" or "false". On read, the
    ''' xs:boolean forms "1" and "0" are accepted as well.
    ''' </summary>
    Private applyRefractionCoefficientField As Boolean
    
    Private applyRefractionCoefficientFieldSpecified As Boolean
    
    ''' <summary>
    ''' sphericity and prismEccentricity are plain stored values with their own flags. No correction
    ''' is computed from them in this class.
    ''' </summary>
    Private sphericityField As Double
    
    Private sphericityFieldSpecified As Boolean
    
    Private prismEccentricityField As Double
    
    Private prismEccentricityFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property refractionCoefficient() As Double
        Get
            Return Me.refractionCoefficientField
        End Get
        Set
            Me.refractionCoefficientField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property refractionCoefficientSpecified() As Boolean
        Get
            Return Me.refractionCoefficientFieldSpecified
        End Get
        Set
            Me.refractionCoefficientFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property applyRefractionCoefficient() As Boolean
        Get
            Return Me.applyRefractionCoefficientField
        End Get
        Set
            Me.applyRefractionCoefficientField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property applyRefractionCoefficientSpecified() As Boolean
        Get
            Return Me.applyRefractionCoefficientFieldSpecified
        End Get
        Set
            Me.applyRefractionCoefficientFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property sphericity() As Double
        Get
            Return Me.sphericityField
        End Get
        Set
            Me.sphericityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property sphericitySpecified() As Boolean
        Get
            Return Me.sphericityFieldSpecified
        End Get
        Set
            Me.sphericityFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property prismEccentricity() As Double
        Get
            Return Me.prismEccentricityField
        End Get
        Set
            Me.prismEccentricityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property prismEccentricitySpecified() As Boolean
        Get
            Return Me.prismEccentricityFieldSpecified
        End Get
        Set
            Me.prismEccentricityFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Describes a laser unit with identity strings and one optional vertical offset. Like the other
''' detail classes, it carries Feature and FieldNote children in Items.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class LaserDetails
    
    Private itemsField() As Object
    
    Private idField As String
    
    ''' <summary>
    ''' laserVertOffset is written only while laserVertOffsetSpecified is True. An offset of exactly
    ''' 0 therefore needs the flag set in order to appear in the XML.
    ''' </summary>
    Private laserVertOffsetField As Double
    
    Private laserVertOffsetFieldSpecified As Boolean
    
    Private manufacturerField As String
    
    Private modelField As String
    
    Private serialNumberField As String
    
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property laserVertOffset() As Double
        Get
            Return Me.laserVertOffsetField
        End Get
        Set
            Me.laserVertOffsetField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property laserVertOffsetSpecified() As Boolean
        Get
            Return Me.laserVertOffsetFieldSpecified
        End Get
        Set
            Me.laserVertOffsetFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property manufacturer() As String
        Get
            Return Me.manufacturerField
        End Get
        Set
            Me.manufacturerField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property model() As String
        Get
            Return Me.modelField
        End Get
        Set
            Me.modelField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property serialNumber() As String
        Get
            Return Me.serialNumberField
        End Get
        Set
            Me.serialNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' Has no attributes of its own. All its content is the Items array, which can hold five kinds of
''' children, among them the ObservationGroup class defined next.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class ControlChecks
    
    Private itemsField() As Object
    
    ''' <summary>
    ''' ObservationGroup, PointResults and TestObservation entries share one array with Feature and
    ''' FieldNote. Code reading it must test each entry's type, for example TypeOf item Is
    ''' ObservationGroup, rather than assume a single kind.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),  _
     System.Xml.Serialization.XmlElementAttribute("ObservationGroup", GetType(ObservationGroup)),  _
     System.Xml.Serialization.XmlElementAttribute("PointResults", GetType(PointResults)),  _
     System.Xml.Serialization.XmlElementAttribute("TestObservation", GetType(TestObservation))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
End Class

''' <summary>
''' Ties a group of observations to a setup, to a target, and optionally to a position on an
''' alignment. It carries eight possible kinds of child elements in Items.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class ObservationGroup
    
    ''' <summary>
    ''' Written as a TargetPoint child element of type PointType. Nothing omits it.
    ''' </summary>
    Private targetPointField As PointType
    
    Private itemsField() As Object
    
    Private idField As String
    
    ''' <summary>
    ''' purpose has no Nothing state, so the field holds its type's default value until assigned. It
    ''' is written only when purposeSpecified is True.
    ''' </summary>
    Private purposeField As purposeType
    
    Private purposeFieldSpecified As Boolean
    
    ''' <summary>
    ''' setupID and targetSetupID are IDREF-typed, so they are meant to hold the id of another
    ''' element in the same document. setID is a plain string with no such schema link.
    ''' </summary>
    Private setupIDField As String
    
    Private targetSetupIDField As String
    
    Private setIDField As String
    
    ''' <summary>
    ''' Backs an attribute holding a list. An array such as {"A1", "B2"} is written as a single
    ''' attribute, coordGeomRefs="A1 B2". On read the text is split on whitespace, so an entry that
    ''' itself contains a space comes back as two entries.
    ''' </summary>
    Private coordGeomRefsField() As String
    
    Private alignRefField As String
    
    Private alignStationNameField As String
    
    ''' <summary>
    ''' alignOffset follows the Double-with-flag pattern, while alignRef and alignStationName are
    ''' strings that are simply omitted when Nothing.
    ''' </summary>
    Private alignOffsetField As Double
    
    Private alignOffsetFieldSpecified As Boolean
    
    Public Property TargetPoint() As PointType
        Get
            Return Me.targetPointField
        End Get
        Set
            Me.targetPointField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The array keeps document order across a round trip, so a Backsight that precedes
    ''' RawObservation entries in the file stays ahead of them. Each entry's runtime type must be
    ''' one of the eight listed types, or writing fails.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Backsight", GetType(Backsight)),  _
     System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),  _
     System.Xml.Serialization.XmlElementAttribute("RawObservation", GetType(RawObservation)),  _
     System.Xml.Serialization.XmlElementAttribute("RedHorizontalPosition", GetType(RedHorizontalPosition)),  _
     System.Xml.Serialization.XmlElementAttribute("RedVerticalObservation", GetType(RedVerticalObservation)),  _
     System.Xml.Serialization.XmlElementAttribute("ReducedArcObservation", GetType(ReducedArcObservation)),  _
     System.Xml.Serialization.XmlElementAttribute("ReducedObservation", GetType(ReducedObservation))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property purpose() As purposeType
        Get
            Return Me.purposeField
        End Get
        Set
            Me.purposeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property purposeSpecified() As Boolean
        Get
            Return Me.purposeFieldSpecified
        End Get
        Set
            Me.purposeFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' Holds only the referenced setup's id text. Finding the element with that id is left to the
    ''' caller.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            Me.setupIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' targetSetupID is typed IDREF like setupID. Both can be set at once, and nothing here checks
    ''' that they differ.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>  _
    Public Property targetSetupID() As String
        Get
            Return Me.targetSetupIDField
        End Get
        Set
            Me.targetSetupIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property setID() As String
        Get
            Return Me.setIDField
        End Get
        Set
            Me.setIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Because the value is an array, assigning Nothing writes no attribute, while an empty array
    ''' can still produce an empty coordGeomRefs attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property coordGeomRefs() As String()
        Get
            Return Me.coordGeomRefsField
        End Get
        Set
            Me.coordGeomRefsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignRef() As String
        Get
            Return Me.alignRefField
        End Get
        Set
            Me.alignRefField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignStationName() As String
        Get
            Return Me.alignStationNameField
        End Get
        Set
            Me.alignStationNameField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written only while alignOffsetSpecified is True, so an offset of 0 needs the flag set in
    ''' order to appear.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignOffset() As Double
        Get
            Return Me.alignOffsetField
        End Get
        Set
            Me.alignOffsetField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property alignOffsetSpecified() As Boolean
        Get
            Return Me.alignOffsetFieldSpecified
        End Get
        Set
            Me.alignOffsetFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Describes a backsight with an optional BacksightPoint child, optional azimuth and target height,
''' a circle reading and a setup reference. Backsight objects appear as entries of
''' ObservationGroup.Items.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class Backsight
    
    ''' <summary>
    ''' Written as a BacksightPoint element of type PointType. Nothing omits it.
    ''' </summary>
    Private backsightPointField As PointType
    
    Private itemsField() As Object
    
    Private idField As String
    
    ''' <summary>
    ''' azimuth and targetHeight each carry a Specified flag, so each is written only when its flag
    ''' is True.
    ''' </summary>
    Private azimuthField As Double
    
    Private azimuthFieldSpecified As Boolean
    
    Private targetHeightField As Double
    
    Private targetHeightFieldSpecified As Boolean
    
    ''' <summary>
    ''' circle has no companion Specified flag, so it is always written, as 0 when never assigned.
    ''' On read, a missing circle attribute leaves it 0 with no way to tell that it was absent.
    ''' </summary>
    Private circleField As Double
    
    Private setupIDField As String
    
    Public Property BacksightPoint() As PointType
        Get
            Return Me.backsightPointField
        End Get
        Set
            Me.backsightPointField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuth() As Double
        Get
            Return Me.azimuthField
        End Get
        Set
            Me.azimuthField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property azimuthSpecified() As Boolean
        Get
            Return Me.azimuthFieldSpecified
        End Get
        Set
            Me.azimuthFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property targetHeight() As Double
        Get
            Return Me.targetHeightField
        End Get
        Set
            Me.targetHeightField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property targetHeightSpecified() As Boolean
        Get
            Return Me.targetHeightFieldSpecified
        End Get
        Set
            Me.targetHeightFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property circle() As Double
        Get
            Return Me.circleField
        End Get
        Set
            Me.circleField = value
        End Set
    End Property
    
    ''' <summary>
    ''' An IDREF string naming the setup this backsight belongs to. It is stored as text only.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            Me.setupIDField = value
        End Set
    End Property
End Class

''' <summary>
''' Adds no members. All content comes from RawObservationType, and this class gives that content
''' the RawObservation element name in this namespace and lets it serve as a document root. These
''' objects appear in ObservationGroup.Items.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class RawObservation
    Inherits RawObservationType
End Class

''' <summary>
''' Records a reduced horizontal position mostly as text attributes, with a typed date, a purpose
''' and two optional uncertainty values. It carries Feature and FieldNote children in Items.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class RedHorizontalPosition
    
    Private itemsField() As Object
    
    Private descField As String
    
    Private nameField As String
    
    Private stateField As String
    
    ''' <summary>
    ''' oID is a plain string attribute, not typed ID, so the schema puts no uniqueness constraint
    ''' on it.
    ''' </summary>
    Private oIDField As String
    
    Private purposeField As purposeType
    
    Private purposeFieldSpecified As Boolean
    
    Private setupIDField As String
    
    ''' <summary>
    ''' dateField is written only when dateFieldSpecified is True, because a Date always holds some
    ''' value even when unset.
    ''' </summary>
    Private dateField As Date
    
    Private dateFieldSpecified As Boolean
    
    Private equipmentUsedField As String
    
    Private horizontalDatumField As String
    
    Private horizontalAdjustmentField As String
    
    ''' <summary>
    ''' Unlike the Double latitude in GPSAntennaDetails, latitude and longitude here are strings.
    ''' Any text read is kept verbatim and is never parsed or checked as a number.
    ''' </summary>
    Private latitudeField As String
    
    Private longitudeField As String
    
    Private horizontalFixField As String
    
    ''' <summary>
    ''' currencyDate is free text, unlike the typed date attribute, so it is written exactly as
    ''' stored with no date formatting.
    ''' </summary>
    Private currencyDateField As String
    
    ''' <summary>
    ''' localUncertainity and positionalUncertainity are independent optional Doubles, each written
    ''' only while its own Specified flag is True.
    ''' </summary>
    Private localUncertainityField As Double
    
    Private localUncertainityFieldSpecified As Boolean
    
    ''' <summary>
    ''' Backs the property [class]. The XML attribute name is class, taken from the property name
    ''' without the brackets.
    ''' </summary>
    Private classField As String
    
    Private orderField As String
    
    Private positionalUncertainityField As Double
    
    Private positionalUncertainityFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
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
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set
            Me.stateField = value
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
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property purpose() As purposeType
        Get
            Return Me.purposeField
        End Get
        Set
            Me.purposeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property purposeSpecified() As Boolean
        Get
            Return Me.purposeFieldSpecified
        End Get
        Set
            Me.purposeFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            Me.setupIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The brackets let a VB keyword serve as the name, and the XML attribute is still called date.
    ''' With DataType "date", only the calendar date is written, so a time of day in the value is
    ''' lost on a round trip and comes back as midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
    Public Property [date]() As Date
        Get
            Return Me.dateField
        End Get
        Set
            Me.dateField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The attribute is present only while this is True. Assigning [date] alone does not write it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property dateSpecified() As Boolean
        Get
            Return Me.dateFieldSpecified
        End Get
        Set
            Me.dateFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property equipmentUsed() As String
        Get
            Return Me.equipmentUsedField
        End Get
        Set
            Me.equipmentUsedField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizontalDatum() As String
        Get
            Return Me.horizontalDatumField
        End Get
        Set
            Me.horizontalDatumField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizontalAdjustment() As String
        Get
            Return Me.horizontalAdjustmentField
        End Get
        Set
            Me.horizontalAdjustmentField = value
        End Set
    End Property
    
    ''' <summary>
    ''' A Nothing value omits the attribute, and an empty string writes an empty one. Both are kept
    ''' as given on read.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property latitude() As String
        Get
            Return Me.latitudeField
        End Get
        Set
            Me.latitudeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property longitude() As String
        Get
            Return Me.longitudeField
        End Get
        Set
            Me.longitudeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizontalFix() As String
        Get
            Return Me.horizontalFixField
        End Get
        Set
            Me.horizontalFixField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property currencyDate() As String
        Get
            Return Me.currencyDateField
        End Get
        Set
            Me.currencyDateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property localUncertainity() As Double
        Get
            Return Me.localUncertainityField
        End Get
        Set
            Me.localUncertainityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property localUncertainitySpecified() As Boolean
        Get
            Return Me.localUncertainityFieldSpecified
        End Get
        Set
            Me.localUncertainityFieldSpecified = value
        End Set
    End Property
    
    ''' <summary>
    ''' The brackets are needed because Class is a VB keyword. Callers refer to it as obj.class, and
    ''' the serializer uses the name class for the attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property [class]() As String
        Get
            Return Me.classField
        End Get
        Set
            Me.classField = value
        End Set
    End Property
    
    ''' <summary>
    ''' order and class are plain strings stored without any check on their values.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property order() As String
        Get
            Return Me.orderField
        End Get
        Set
            Me.orderField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written only while positionalUncertainitySpecified is True. As with the other Doubles, there
    ''' is no check on sign or range.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property positionalUncertainity() As Double
        Get
            Return Me.positionalUncertainityField
        End Get
        Set
            Me.positionalUncertainityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property positionalUncertainitySpecified() As Boolean
        Get
            Return Me.positionalUncertainityFieldSpecified
        End Get
        Set
            Me.positionalUncertainityFieldSpecified = value
        End Set
    End Property
End Class

End Namespace
