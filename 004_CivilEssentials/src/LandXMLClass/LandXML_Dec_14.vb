' Holds three kinds of LandXML 1.2 survey observation as plain mutable records that
' System.Xml.Serialization.XmlSerializer maps to and from XML: a vertical observation with height
' and datum attributes, a reduced arc observation and a reduced point-to-point observation. Each
' public property reads or writes one private backing field, and its serialization attribute
' decides whether the value becomes an XML attribute, a child element or nothing. Optional
' value-typed attributes are paired with a Boolean ...Specified property that the serializer
' checks before writing and sets after reading, so callers must set both. Feature and FieldNote
' children share one Items array per record. No property validates its input or derives one value
' from another.
Option Strict Off
Option Explicit On

Imports System
Namespace LandXMLClass

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class RedVerticalObservation
    
    ''' <summary>
    ''' Ordered mix of Feature and FieldNote objects that become child elements of this record. When
    ''' this is Nothing, no child elements are written.
    ''' </summary>
    Private itemsField() As Object
    
    ''' <summary>
    ''' Holds free text, and Nothing omits the desc attribute. The same rule applies to every String
    ''' field in this file.
    ''' </summary>
    Private descField As String
    
    Private nameField As String
    
    ''' <summary>
    ''' Here state is a free-text String, unlike the stateType enum used by the other two classes.
    ''' Because of that there is no Specified flag, and any text is written exactly as given.
    ''' </summary>
    Private stateField As String
    
    ''' <summary>
    ''' Plain string attribute. Nothing in this class checks it against any other record.
    ''' </summary>
    Private oIDField As String
    
    ''' <summary>
    ''' Starts at the enum's zero member. That value is written only while purposeFieldSpecified is
    ''' True, so leaving purpose unset and setting it to the zero member give the same XML until the
    ''' flag is raised.
    ''' </summary>
    Private purposeField As purposeType
    
    ''' <summary>
    ''' Backs purposeSpecified. The serializer pairs that property with purpose only through its
    ''' name.
    ''' </summary>
    Private purposeFieldSpecified As Boolean
    
    ''' <summary>
    ''' Written with the xs:IDREF data type, so the text is expected to match an xs:ID value
    ''' somewhere else in the same document.
    ''' </summary>
    Private setupIDField As String
    
    ''' <summary>
    ''' Typed as xs:date on the wire, so only the calendar day survives a round trip. A value
    ''' holding 10:30 is written as the day alone and reads back with a time of 00:00.
    ''' </summary>
    Private dateField As DateTime
    
    ''' <summary>
    ''' While this is False the date attribute is left out, even if dateField was assigned. If the
    ''' attribute is missing on read, dateField stays DateTime.MinValue and this flag stays False.
    ''' </summary>
    Private dateFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free-text attribute. Nothing in this class relates it to any other record.
    ''' </summary>
    Private equipmentUsedField As String
    
    ''' <summary>
    ''' Defaults to 0.0, and it is written only when heightFieldSpecified is True. That flag is what
    ''' tells a real height of 0 apart from an absent one.
    ''' </summary>
    Private heightField As Double
    
    ''' <summary>
    ''' Must be raised by the caller alongside height. Assigning height does not touch this flag.
    ''' </summary>
    Private heightFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free text with no Specified flag, so only Nothing suppresses it.
    ''' </summary>
    Private verticalAdjustmentField As String
    
    ''' <summary>
    ''' Free text, written whenever it is not Nothing.
    ''' </summary>
    Private verticalFixField As String
    
    ''' <summary>
    ''' Optional Double paired with geosphoidFieldSpecified. It is omitted from the XML while that
    ''' flag is False.
    ''' </summary>
    Private geosphoidField As Double
    
    Private geosphoidFieldSpecified As Boolean
    
    ''' <summary>
    ''' gsDatum, gsModel and gsMethod are three independent strings. Setting one does not require or
    ''' fill in the others.
    ''' </summary>
    Private gsDatumField As String
    
    Private gsModelField As String
    
    Private gsMethodField As String
    
    ''' <summary>
    ''' Free-text attribute with no format check.
    ''' </summary>
    Private originMarkField As String
    
    ''' <summary>
    ''' Free text. It is not linked to verticalAdjustment or verticalFix by any code here.
    ''' </summary>
    Private verticalDatumField As String
    
    ''' <summary>
    ''' Optional Double. It is written only when localUncertainityFieldSpecified is True, using the
    ''' property's own spelling as the attribute name.
    ''' </summary>
    Private localUncertainityField As Double
    
    ''' <summary>
    ''' The serializer sets this to True when it reads the matching attribute, so after a load it
    ''' shows whether the source carried the value.
    ''' </summary>
    Private localUncertainityFieldSpecified As Boolean
    
    ''' <summary>
    ''' Surfaced through the bracketed [class] property because class is a reserved word in Visual
    ''' Basic. The XML attribute name is still class.
    ''' </summary>
    Private classField As String
    
    ''' <summary>
    ''' Free text. Any ordering or ranking meaning is left to the caller.
    ''' </summary>
    Private orderField As String
    
    ''' <summary>
    ''' Optional Double handled the same way as localUncertainity. It needs its Specified flag to be
    ''' emitted.
    ''' </summary>
    Private positionalUncertainityField As Double
    
    Private positionalUncertainityFieldSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            ' Returns the stored array itself rather than a copy, so a caller that edits its
            ' elements changes what this record will serialize.
            Return Me.itemsField
        End Get
        Set
            ' Each element must be a Feature or a FieldNote. The serializer picks the element name
            ' from the object's runtime type and cannot write an object of any other type.
            Me.itemsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            ' Stored as given. An empty string still produces desc="" in the XML, while Nothing
            ' produces no attribute.
            Me.descField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set
            Me.stateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property oID() As String
        Get
            Return Me.oIDField
        End Get
        Set
            Me.oIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property purpose() As purposeType
        Get
            Return Me.purposeField
        End Get
        Set
            ' Assigning purpose does not raise purposeSpecified. Set that flag too, or the value
            ' is dropped on write.
            Me.purposeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property purposeSpecified() As Boolean
        Get
            Return Me.purposeFieldSpecified
        End Get
        Set
            ' XmlIgnore keeps this flag itself out of the XML. The pairing with purpose depends
            ' only on the name being purpose followed by Specified, so renaming either property
            ' breaks it.
            Me.purposeFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            ' Nothing omits the attribute. A non-null value is written even if no element carries
            ' a matching ID.
            Me.setupIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="date")>  _
    Public Property [date]() As DateTime
        Get
            Return Me.dateField
        End Get
        Set
            ' The time part and Kind of the assigned DateTime are kept in memory but are lost once
            ' the value goes through XML as xs:date.
            Me.dateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property dateSpecified() As Boolean
        Get
            Return Me.dateFieldSpecified
        End Get
        Set
            ' Set this to True whenever date holds a meaningful value. Otherwise the attribute is
            ' never written.
            Me.dateFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property equipmentUsed() As String
        Get
            Return Me.equipmentUsedField
        End Get
        Set
            Me.equipmentUsedField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property height() As Double
        Get
            Return Me.heightField
        End Get
        Set
            ' Setting height to 12.5 without heightSpecified = True writes nothing. With the flag
            ' set, the record writes height="12.5".
            Me.heightField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property heightSpecified() As Boolean
        Get
            Return Me.heightFieldSpecified
        End Get
        Set
            ' Clearing this flag drops the height attribute on the next write but keeps the stored
            ' number.
            Me.heightFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property verticalAdjustment() As String
        Get
            Return Me.verticalAdjustmentField
        End Get
        Set
            Me.verticalAdjustmentField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property verticalFix() As String
        Get
            Return Me.verticalFixField
        End Get
        Set
            Me.verticalFixField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property geosphoid() As Double
        Get
            Return Me.geosphoidField
        End Get
        Set
            ' Any Double is accepted, including negative values. No range is enforced.
            Me.geosphoidField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property geosphoidSpecified() As Boolean
        Get
            Return Me.geosphoidFieldSpecified
        End Get
        Set
            Me.geosphoidFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property gsDatum() As String
        Get
            Return Me.gsDatumField
        End Get
        Set
            Me.gsDatumField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property gsModel() As String
        Get
            Return Me.gsModelField
        End Get
        Set
            Me.gsModelField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property gsMethod() As String
        Get
            Return Me.gsMethodField
        End Get
        Set
            Me.gsMethodField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property originMark() As String
        Get
            Return Me.originMarkField
        End Get
        Set
            Me.originMarkField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property verticalDatum() As String
        Get
            Return Me.verticalDatumField
        End Get
        Set
            Me.verticalDatumField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property localUncertainity() As Double
        Get
            Return Me.localUncertainityField
        End Get
        Set
            ' No range check is made. The value is written only when localUncertainitySpecified is
            ' True.
            Me.localUncertainityField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property localUncertainitySpecified() As Boolean
        Get
            Return Me.localUncertainityFieldSpecified
        End Get
        Set
            Me.localUncertainityFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property [class]() As String
        Get
            ' Callers in Visual Basic must write the brackets, as in obs.[class] = "A".
            Return Me.classField
        End Get
        Set
            Me.classField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property order() As String
        Get
            Return Me.orderField
        End Get
        Set
            Me.orderField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property positionalUncertainity() As Double
        Get
            Return Me.positionalUncertainityField
        End Get
        Set
            ' Stored as given. It is only emitted with positionalUncertainitySpecified set to
            ' True.
            Me.positionalUncertainityField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class ReducedArcObservation
    
    ''' <summary>
    ''' Written as a TargetPoint child element. The serializer emits elements in declaration order,
    ''' so it comes before OffsetVals and the Items children. Nothing omits it.
    ''' </summary>
    Private targetPointField As PointType
    
    ''' <summary>
    ''' Written as an OffsetVals child element after TargetPoint. Nothing omits it.
    ''' </summary>
    Private offsetValsField As OffsetVals
    
    ''' <summary>
    ''' Feature and FieldNote children that follow TargetPoint and OffsetVals in the written element
    ''' order.
    ''' </summary>
    Private itemsField() As Object
    
    ''' <summary>
    ''' Enum attribute written only while purposeFieldSpecified is True.
    ''' </summary>
    Private purposeField As purposeType
    
    ''' <summary>
    ''' Backs purposeSpecified, which must be raised for purpose to reach the XML.
    ''' </summary>
    Private purposeFieldSpecified As Boolean
    
    ''' <summary>
    ''' setupID and targetSetupID are both written as xs:IDREF values. Each should name an element
    ''' ID elsewhere in the document.
    ''' </summary>
    Private setupIDField As String
    
    ''' <summary>
    ''' Independent of setupIDField. Nothing here requires the two to differ.
    ''' </summary>
    Private targetSetupIDField As String
    
    ''' <summary>
    ''' A plain string rather than an IDREF, so no ID matching is implied by its data type.
    ''' </summary>
    Private setIDField As String
    
    ''' <summary>
    ''' Unlike most numeric values here, chordAzimuth, radius and length have no Specified
    ''' companion, so they are always written. A freshly constructed record writes chordAzimuth="0",
    ''' radius="0" and length="0".
    ''' </summary>
    Private chordAzimuthField As Double
    
    ''' <summary>
    ''' Always written. It is never checked against length or chordAzimuth.
    ''' </summary>
    Private radiusField As Double
    
    ''' <summary>
    ''' Always emitted, even when it is zero. No relation to radius is computed.
    ''' </summary>
    Private lengthField As Double
    
    ''' <summary>
    ''' Has no Specified flag, so the rot attribute is always written. A record whose rot was never
    ''' assigned writes the zero member of clockwise.
    ''' </summary>
    Private rotField As clockwise
    
    ''' <summary>
    ''' Free-text attribute. Nothing omits it.
    ''' </summary>
    Private equipmentUsedField As String
    
    ''' <summary>
    ''' Optional Double. It needs arcAzimuthAccuracyFieldSpecified set to True to be written.
    ''' </summary>
    Private arcAzimuthAccuracyField As Double
    
    ''' <summary>
    ''' Set by the serializer when the attribute is present on read.
    ''' </summary>
    Private arcAzimuthAccuracyFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double paired with arcLengthAccuracyFieldSpecified.
    ''' </summary>
    Private arcLengthAccuracyField As Double
    
    ''' <summary>
    ''' Must be raised by the caller together with arcLengthAccuracy.
    ''' </summary>
    Private arcLengthAccuracyFieldSpecified As Boolean
    
    ''' <summary>
    ''' xs:date on the wire, so any time of day is lost on a round trip.
    ''' </summary>
    Private dateField As DateTime
    
    ''' <summary>
    ''' False keeps the date attribute out of the XML. After a load, it shows whether the attribute
    ''' was present.
    ''' </summary>
    Private dateFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free text with no fixed list of values enforced here.
    ''' </summary>
    Private arcTypeField As String
    
    ''' <summary>
    ''' Free-text attribute. No link to another survey is resolved by this class.
    ''' </summary>
    Private adoptedSurveyField As String
    
    ''' <summary>
    ''' lengthAccClass and azimuthAccClass are unchecked strings, independent of the numeric
    ''' accuracy fields.
    ''' </summary>
    Private lengthAccClassField As String
    
    Private azimuthAccClassField As String
    
    ''' <summary>
    ''' Optional Double that is emitted only with its Specified flag raised.
    ''' </summary>
    Private azimuthAdoptionFactorField As Double
    
    Private azimuthAdoptionFactorFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double handled like azimuthAdoptionFactor.
    ''' </summary>
    Private lengthAdoptionFactorField As Double
    
    Private lengthAdoptionFactorFieldSpecified As Boolean
    
    ''' <summary>
    ''' name and desc are plain strings. Nothing omits each attribute.
    ''' </summary>
    Private nameField As String
    
    Private descField As String
    
    ''' <summary>
    ''' A stateType enum here, unlike the String state of the vertical observation class. It is
    ''' written only while stateFieldSpecified is True.
    ''' </summary>
    Private stateField As stateType
    
    ''' <summary>
    ''' Backs stateSpecified. Leaving it False drops state from the XML.
    ''' </summary>
    Private stateFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free-text attribute with no uniqueness check.
    ''' </summary>
    Private oIDField As String
    
    ''' <summary>
    ''' A string array on an attribute is serialized as one space-separated list. {"A","B"} becomes
    ''' coordGeomRefs="A B", so an entry that itself contains a space splits into two on reading
    ''' back.
    ''' </summary>
    Private coordGeomRefsField() As String
    
    ''' <summary>
    ''' alignRef and alignStationName are plain strings, not IDREFs. No lookup is done here.
    ''' </summary>
    Private alignRefField As String
    
    Private alignStationNameField As String
    
    ''' <summary>
    ''' Optional Double paired with alignOffsetFieldSpecified.
    ''' </summary>
    Private alignOffsetField As Double
    
    ''' <summary>
    ''' The serializer consults this flag through the alignOffsetSpecified property name.
    ''' </summary>
    Private alignOffsetFieldSpecified As Boolean
    
    '''<remarks/>
    Public Property TargetPoint() As PointType
        Get
            ' Returns the stored object itself, so changes made through it change this record.
            Return Me.targetPointField
        End Get
        Set
            ' Assigning Nothing removes the TargetPoint element from the next write.
            Me.targetPointField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property OffsetVals() As OffsetVals
        Get
            Return Me.offsetValsField
        End Get
        Set
            Me.offsetValsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            ' Returns the stored array without copying. Replacing an element in it alters this
            ' record's output.
            Return Me.itemsField
        End Get
        Set
            ' Only Feature or FieldNote instances can be serialized from this array. The element
            ' name follows each item's runtime type.
            Me.itemsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property purpose() As purposeType
        Get
            Return Me.purposeField
        End Get
        Set
            Me.purposeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property purposeSpecified() As Boolean
        Get
            Return Me.purposeFieldSpecified
        End Get
        Set
            Me.purposeFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            Me.setupIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property targetSetupID() As String
        Get
            Return Me.targetSetupIDField
        End Get
        Set
            Me.targetSetupIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property setID() As String
        Get
            Return Me.setIDField
        End Get
        Set
            Me.setIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property chordAzimuth() As Double
        Get
            Return Me.chordAzimuthField
        End Get
        Set
            Me.chordAzimuthField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property radius() As Double
        Get
            Return Me.radiusField
        End Get
        Set
            ' No check against zero or negative values. Whatever is stored is written as the
            ' radius attribute.
            Me.radiusField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property length() As Double
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property rot() As clockwise
        Get
            Return Me.rotField
        End Get
        Set
            ' Any member of clockwise can be assigned. The value is always serialized.
            Me.rotField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property equipmentUsed() As String
        Get
            Return Me.equipmentUsedField
        End Get
        Set
            Me.equipmentUsedField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property arcAzimuthAccuracy() As Double
        Get
            Return Me.arcAzimuthAccuracyField
        End Get
        Set
            Me.arcAzimuthAccuracyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property arcAzimuthAccuracySpecified() As Boolean
        Get
            Return Me.arcAzimuthAccuracyFieldSpecified
        End Get
        Set
            Me.arcAzimuthAccuracyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property arcLengthAccuracy() As Double
        Get
            Return Me.arcLengthAccuracyField
        End Get
        Set
            Me.arcLengthAccuracyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property arcLengthAccuracySpecified() As Boolean
        Get
            Return Me.arcLengthAccuracyFieldSpecified
        End Get
        Set
            Me.arcLengthAccuracyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="date")>  _
    Public Property [date]() As DateTime
        Get
            Return Me.dateField
        End Get
        Set
            ' Only the calendar day reaches the XML. The dateSpecified flag must also be True.
            Me.dateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property dateSpecified() As Boolean
        Get
            Return Me.dateFieldSpecified
        End Get
        Set
            Me.dateFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property arcType() As String
        Get
            Return Me.arcTypeField
        End Get
        Set
            Me.arcTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property adoptedSurvey() As String
        Get
            Return Me.adoptedSurveyField
        End Get
        Set
            Me.adoptedSurveyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property lengthAccClass() As String
        Get
            Return Me.lengthAccClassField
        End Get
        Set
            Me.lengthAccClassField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthAccClass() As String
        Get
            Return Me.azimuthAccClassField
        End Get
        Set
            Me.azimuthAccClassField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthAdoptionFactor() As Double
        Get
            Return Me.azimuthAdoptionFactorField
        End Get
        Set
            Me.azimuthAdoptionFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property azimuthAdoptionFactorSpecified() As Boolean
        Get
            Return Me.azimuthAdoptionFactorFieldSpecified
        End Get
        Set
            Me.azimuthAdoptionFactorFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property lengthAdoptionFactor() As Double
        Get
            Return Me.lengthAdoptionFactorField
        End Get
        Set
            Me.lengthAdoptionFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property lengthAdoptionFactorSpecified() As Boolean
        Get
            Return Me.lengthAdoptionFactorFieldSpecified
        End Get
        Set
            Me.lengthAdoptionFactorFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            Me.descField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property state() As stateType
        Get
            Return Me.stateField
        End Get
        Set
            ' Assigning state does not raise stateSpecified. Set both, or the attribute is
            ' dropped.
            Me.stateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property stateSpecified() As Boolean
        Get
            Return Me.stateFieldSpecified
        End Get
        Set
            Me.stateFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property oID() As String
        Get
            Return Me.oIDField
        End Get
        Set
            Me.oIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property coordGeomRefs() As String()
        Get
            ' Returns the stored array, so callers share it with this record.
            Return Me.coordGeomRefsField
        End Get
        Set
            ' Nothing omits the attribute. Every element is joined with single spaces when
            ' written.
            Me.coordGeomRefsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignRef() As String
        Get
            Return Me.alignRefField
        End Get
        Set
            Me.alignRefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignStationName() As String
        Get
            Return Me.alignStationNameField
        End Get
        Set
            Me.alignStationNameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignOffset() As Double
        Get
            Return Me.alignOffsetField
        End Get
        Set
            ' Stored unchecked. It is only emitted when alignOffsetSpecified is True.
            Me.alignOffsetField = value
        End Set
    End Property
    
    '''<remarks/>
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

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
Public Class ReducedObservation
    
    ''' <summary>
    ''' Serialized as the TargetPoint child element ahead of OffsetVals and Items, matching
    ''' declaration order.
    ''' </summary>
    Private targetPointField As PointType
    
    ''' <summary>
    ''' OffsetVals child element. Nothing omits it.
    ''' </summary>
    Private offsetValsField As OffsetVals
    
    ''' <summary>
    ''' Feature and FieldNote children written after the two single child elements.
    ''' </summary>
    Private itemsField() As Object
    
    ''' <summary>
    ''' Enum attribute gated by purposeFieldSpecified.
    ''' </summary>
    Private purposeField As purposeType
    
    ''' <summary>
    ''' Must be True for purpose to be written.
    ''' </summary>
    Private purposeFieldSpecified As Boolean
    
    ''' <summary>
    ''' setupID, targetSetupID and targetSetup2ID are all typed xs:IDREF. Each should name an
    ''' element ID in the same document.
    ''' </summary>
    Private setupIDField As String
    
    ''' <summary>
    ''' No rule here ties it to setupIDField.
    ''' </summary>
    Private targetSetupIDField As String
    
    ''' <summary>
    ''' Independent third reference. It may be left Nothing while the others are set.
    ''' </summary>
    Private targetSetup2IDField As String
    
    ''' <summary>
    ''' Plain string, not an IDREF.
    ''' </summary>
    Private setIDField As String
    
    ''' <summary>
    ''' Optional Double written only with targetHeightFieldSpecified raised.
    ''' </summary>
    Private targetHeightField As Double
    
    ''' <summary>
    ''' Separates a real zero height from an absent one.
    ''' </summary>
    Private targetHeightFieldSpecified As Boolean
    
    ''' <summary>
    ''' azimuth, horizDistance, vertDistance, horizAngle, slopeDistance and zenithAngle are
    ''' independent optional values. Setting slopeDistance and zenithAngle leaves horizDistance at 0
    ''' and unspecified, since nothing here computes one value from another.
    ''' </summary>
    Private azimuthField As Double
    
    ''' <summary>
    ''' Raised by the serializer when the azimuth attribute is read.
    ''' </summary>
    Private azimuthFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double paired with horizDistanceFieldSpecified.
    ''' </summary>
    Private horizDistanceField As Double
    
    Private horizDistanceFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double. It is omitted while vertDistanceFieldSpecified is False.
    ''' </summary>
    Private vertDistanceField As Double
    
    Private vertDistanceFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double. No unit conversion or range check is done.
    ''' </summary>
    Private horizAngleField As Double
    
    Private horizAngleFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double paired with slopeDistanceFieldSpecified.
    ''' </summary>
    Private slopeDistanceField As Double
    
    Private slopeDistanceFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double. It is not reconciled with vertDistance or slopeDistance.
    ''' </summary>
    Private zenithAngleField As Double
    
    Private zenithAngleFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free-text attribute.
    ''' </summary>
    Private equipmentUsedField As String
    
    ''' <summary>
    ''' azimuthAccuracy, distanceAccuracy and angleAccuracy each need their own Specified flag
    ''' raised to be written.
    ''' </summary>
    Private azimuthAccuracyField As Double
    
    Private azimuthAccuracyFieldSpecified As Boolean
    
    Private distanceAccuracyField As Double
    
    Private distanceAccuracyFieldSpecified As Boolean
    
    Private angleAccuracyField As Double
    
    Private angleAccuracyFieldSpecified As Boolean
    
    ''' <summary>
    ''' xs:date on the wire, so only the day survives.
    ''' </summary>
    Private dateField As DateTime
    
    ''' <summary>
    ''' Leave False to omit the date attribute.
    ''' </summary>
    Private dateFieldSpecified As Boolean
    
    ''' <summary>
    ''' distanceType, azimuthType and angleType are unchecked strings.
    ''' </summary>
    Private distanceTypeField As String
    
    Private azimuthTypeField As String
    
    Private angleTypeField As String
    
    ''' <summary>
    ''' The three adopted...Survey fields are plain strings. No survey is looked up here.
    ''' </summary>
    Private adoptedAzimuthSurveyField As String
    
    Private adoptedDistanceSurveyField As String
    
    Private adoptedAngleSurveyField As String
    
    ''' <summary>
    ''' The three accuracy class fields are free text, independent of the numeric accuracies.
    ''' </summary>
    Private distanceAccClassField As String
    
    Private azimuthAccClassField As String
    
    Private angleAccClassField As String
    
    ''' <summary>
    ''' Optional Double gated by azimuthAdoptionFactorFieldSpecified.
    ''' </summary>
    Private azimuthAdoptionFactorField As Double
    
    Private azimuthAdoptionFactorFieldSpecified As Boolean
    
    ''' <summary>
    ''' Optional Double gated by distanceAdoptionFactorFieldSpecified.
    ''' </summary>
    Private distanceAdoptionFactorField As Double
    
    Private distanceAdoptionFactorFieldSpecified As Boolean
    
    ''' <summary>
    ''' name and desc are plain strings. Nothing omits each attribute.
    ''' </summary>
    Private nameField As String
    
    Private descField As String
    
    ''' <summary>
    ''' stateType enum written only while stateFieldSpecified is True.
    ''' </summary>
    Private stateField As stateType
    
    Private stateFieldSpecified As Boolean
    
    ''' <summary>
    ''' Free-text attribute with no uniqueness check.
    ''' </summary>
    Private oIDField As String
    
    ''' <summary>
    ''' Kept as text rather than a Double, so the value is written exactly as stored. Its attribute
    ''' name comes from the property, MSLDistance, with a capital M.
    ''' </summary>
    Private mSLDistanceField As String
    
    ''' <summary>
    ''' Also a String, so no numeric parsing or formatting is applied.
    ''' </summary>
    Private spherDistanceField As String
    
    ''' <summary>
    ''' Serialized as one space-separated attribute value. Entries containing spaces split on
    ''' reading back.
    ''' </summary>
    Private coordGeomRefsField() As String
    
    Private alignRefField As String
    
    Private alignStationNameField As String
    
    ''' <summary>
    ''' Optional Double paired with alignOffsetFieldSpecified.
    ''' </summary>
    Private alignOffsetField As Double
    
    Private alignOffsetFieldSpecified As Boolean
    
    '''<remarks/>
    Public Property TargetPoint() As PointType
        Get
            ' Returns the stored object itself, not a copy.
            Return Me.targetPointField
        End Get
        Set
            ' Nothing removes the TargetPoint element from the output.
            Me.targetPointField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property OffsetVals() As OffsetVals
        Get
            Return Me.offsetValsField
        End Get
        Set
            Me.offsetValsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
     System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
    Public Property Items() As Object()
        Get
            ' Returns the stored array. Edits to it change this record.
            Return Me.itemsField
        End Get
        Set
            ' Only Feature and FieldNote items can be written.
            Me.itemsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property purpose() As purposeType
        Get
            Return Me.purposeField
        End Get
        Set
            Me.purposeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property purposeSpecified() As Boolean
        Get
            Return Me.purposeFieldSpecified
        End Get
        Set
            Me.purposeFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property setupID() As String
        Get
            Return Me.setupIDField
        End Get
        Set
            ' Nothing omits the attribute. No ID check happens on assignment.
            Me.setupIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property targetSetupID() As String
        Get
            Return Me.targetSetupIDField
        End Get
        Set
            Me.targetSetupIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="IDREF")>  _
    Public Property targetSetup2ID() As String
        Get
            Return Me.targetSetup2IDField
        End Get
        Set
            ' Stored as given. It is emitted only when not Nothing.
            Me.targetSetup2IDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property setID() As String
        Get
            Return Me.setIDField
        End Get
        Set
            Me.setIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property targetHeight() As Double
        Get
            Return Me.targetHeightField
        End Get
        Set
            ' Set targetHeightSpecified as well, or the height is dropped on write.
            Me.targetHeightField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property targetHeightSpecified() As Boolean
        Get
            Return Me.targetHeightFieldSpecified
        End Get
        Set
            Me.targetHeightFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuth() As Double
        Get
            Return Me.azimuthField
        End Get
        Set
            ' Assigning azimuth leaves azimuthSpecified unchanged.
            Me.azimuthField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property azimuthSpecified() As Boolean
        Get
            Return Me.azimuthFieldSpecified
        End Get
        Set
            Me.azimuthFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizDistance() As Double
        Get
            Return Me.horizDistanceField
        End Get
        Set
            ' Nothing else is updated when this changes.
            Me.horizDistanceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property horizDistanceSpecified() As Boolean
        Get
            Return Me.horizDistanceFieldSpecified
        End Get
        Set
            Me.horizDistanceFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property vertDistance() As Double
        Get
            Return Me.vertDistanceField
        End Get
        Set
            Me.vertDistanceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property vertDistanceSpecified() As Boolean
        Get
            Return Me.vertDistanceFieldSpecified
        End Get
        Set
            Me.vertDistanceFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property horizAngle() As Double
        Get
            Return Me.horizAngleField
        End Get
        Set
            Me.horizAngleField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property horizAngleSpecified() As Boolean
        Get
            Return Me.horizAngleFieldSpecified
        End Get
        Set
            Me.horizAngleFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property slopeDistance() As Double
        Get
            Return Me.slopeDistanceField
        End Get
        Set
            ' Stored unchecked. It is emitted only with slopeDistanceSpecified set to True.
            Me.slopeDistanceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property slopeDistanceSpecified() As Boolean
        Get
            Return Me.slopeDistanceFieldSpecified
        End Get
        Set
            Me.slopeDistanceFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property zenithAngle() As Double
        Get
            Return Me.zenithAngleField
        End Get
        Set
            ' The caller must also raise zenithAngleSpecified.
            Me.zenithAngleField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property zenithAngleSpecified() As Boolean
        Get
            Return Me.zenithAngleFieldSpecified
        End Get
        Set
            Me.zenithAngleFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property equipmentUsed() As String
        Get
            Return Me.equipmentUsedField
        End Get
        Set
            Me.equipmentUsedField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthAccuracy() As Double
        Get
            Return Me.azimuthAccuracyField
        End Get
        Set
            Me.azimuthAccuracyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property azimuthAccuracySpecified() As Boolean
        Get
            Return Me.azimuthAccuracyFieldSpecified
        End Get
        Set
            Me.azimuthAccuracyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property distanceAccuracy() As Double
        Get
            Return Me.distanceAccuracyField
        End Get
        Set
            Me.distanceAccuracyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property distanceAccuracySpecified() As Boolean
        Get
            Return Me.distanceAccuracyFieldSpecified
        End Get
        Set
            Me.distanceAccuracyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property angleAccuracy() As Double
        Get
            Return Me.angleAccuracyField
        End Get
        Set
            Me.angleAccuracyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property angleAccuracySpecified() As Boolean
        Get
            Return Me.angleAccuracyFieldSpecified
        End Get
        Set
            Me.angleAccuracyFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(dataType:="date")>  _
    Public Property [date]() As DateTime
        Get
            Return Me.dateField
        End Get
        Set
            ' The time part is lost once serialized as xs:date.
            Me.dateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property dateSpecified() As Boolean
        Get
            Return Me.dateFieldSpecified
        End Get
        Set
            ' True makes the date attribute appear on the next write.
            Me.dateFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property distanceType() As String
        Get
            Return Me.distanceTypeField
        End Get
        Set
            Me.distanceTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthType() As String
        Get
            Return Me.azimuthTypeField
        End Get
        Set
            Me.azimuthTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property angleType() As String
        Get
            Return Me.angleTypeField
        End Get
        Set
            Me.angleTypeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property adoptedAzimuthSurvey() As String
        Get
            Return Me.adoptedAzimuthSurveyField
        End Get
        Set
            Me.adoptedAzimuthSurveyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property adoptedDistanceSurvey() As String
        Get
            Return Me.adoptedDistanceSurveyField
        End Get
        Set
            Me.adoptedDistanceSurveyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property adoptedAngleSurvey() As String
        Get
            Return Me.adoptedAngleSurveyField
        End Get
        Set
            Me.adoptedAngleSurveyField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property distanceAccClass() As String
        Get
            Return Me.distanceAccClassField
        End Get
        Set
            Me.distanceAccClassField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthAccClass() As String
        Get
            Return Me.azimuthAccClassField
        End Get
        Set
            Me.azimuthAccClassField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property angleAccClass() As String
        Get
            Return Me.angleAccClassField
        End Get
        Set
            Me.angleAccClassField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property azimuthAdoptionFactor() As Double
        Get
            Return Me.azimuthAdoptionFactorField
        End Get
        Set
            Me.azimuthAdoptionFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property azimuthAdoptionFactorSpecified() As Boolean
        Get
            Return Me.azimuthAdoptionFactorFieldSpecified
        End Get
        Set
            ' The pairing with azimuthAdoptionFactor relies on this exact property name.
            Me.azimuthAdoptionFactorFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property distanceAdoptionFactor() As Double
        Get
            Return Me.distanceAdoptionFactorField
        End Get
        Set
            Me.distanceAdoptionFactorField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property distanceAdoptionFactorSpecified() As Boolean
        Get
            Return Me.distanceAdoptionFactorFieldSpecified
        End Get
        Set
            Me.distanceAdoptionFactorFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property desc() As String
        Get
            Return Me.descField
        End Get
        Set
            Me.descField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property state() As stateType
        Get
            Return Me.stateField
        End Get
        Set
            ' Assigning state does not raise stateSpecified.
            Me.stateField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property stateSpecified() As Boolean
        Get
            Return Me.stateFieldSpecified
        End Get
        Set
            Me.stateFieldSpecified = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property oID() As String
        Get
            Return Me.oIDField
        End Get
        Set
            Me.oIDField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property MSLDistance() As String
        Get
            ' Returns the stored text unchanged.
            Return Me.mSLDistanceField
        End Get
        Set
            ' Any text is accepted, including non-numeric text.
            Me.mSLDistanceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property spherDistance() As String
        Get
            Return Me.spherDistanceField
        End Get
        Set
            Me.spherDistanceField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property coordGeomRefs() As String()
        Get
            Return Me.coordGeomRefsField
        End Get
        Set
            ' Nothing omits the attribute. Elements are joined with single spaces when written.
            Me.coordGeomRefsField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignRef() As String
        Get
            Return Me.alignRefField
        End Get
        Set
            Me.alignRefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignStationName() As String
        Get
            Return Me.alignStationNameField
        End Get
        Set
            Me.alignStationNameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property alignOffset() As Double
        Get
            Return Me.alignOffsetField
        End Get
        Set
            Me.alignOffsetField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property alignOffsetSpecified() As Boolean
        Get
            Return Me.alignOffsetFieldSpecified
        End Get
        Set
            ' Clearing this drops alignOffset from the next write, but the stored number is kept.
            Me.alignOffsetFieldSpecified = value
        End Set
    End Property
    
End Class
End Namespace
