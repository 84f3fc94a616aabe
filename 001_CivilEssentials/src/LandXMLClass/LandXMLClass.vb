' Maps several LandXML 1.2 elements onto .NET classes so that
' System.Xml.Serialization.XmlSerializer can read and write them: instrument and laser setups,
' survey monuments, point lists and alignment PI entries. Each class holds private fields behind
' plain properties. Attributes on the properties tell the serializer whether a value is an XML
' attribute or a child element, which element names map to which types, and how IDs and dates are
' formatted. Optional Double, Date and enum attributes are paired with a Boolean ...Specified
' property that the serializer checks, so a value set without its flag is left out of the output.
' Option Strict Off lets this file use late binding and implicit narrowing conversions.
Option Strict Off
Option Explicit On

Namespace LandXMLClass
    ''' <summary>
    ''' AnonymousType marks the schema type as declared inline within its element. XmlRoot lets an
    ''' instance be serialized as a document element in the LandXML namespace, and IsNullable False
    ''' means a Nothing root is not written with xsi:nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class InstrumentSetup
        Inherits Object

        ''' <summary>
        ''' Backing store for Items, which keeps children of mixed element kinds in the order they
        ''' appear in the document.
        ''' </summary>
        Private itemsField() As Object

        Private idField As String

        Private instrumentDetailsIDField As String

        Private stationNameField As String

        ''' <summary>
        ''' instrumentHeight has no Specified partner, so it is always written, as 0 if never set.
        ''' </summary>
        Private instrumentHeightField As Double

        Private orientationAzimuthField As Double

        ''' <summary>
        ''' Gate for orientationAzimuth. The attribute is written only when this is True, and
        ''' reading a file sets it True only if the attribute was present.
        ''' </summary>
        Private orientationAzimuthFieldSpecified As Boolean

        Private circleAzimuthField As Double

        Private circleAzimuthFieldSpecified As Boolean

        ''' <summary>
        ''' Enum value for the status attribute, written only when statusFieldSpecified is True,
        ''' because an enum cannot be Nothing to signal absence.
        ''' </summary>
        Private statusField As observationStatusType

        Private statusFieldSpecified As Boolean

        ''' <summary>
        ''' Each XmlElement attribute pairs an element name with a type. On reading, the element
        ''' name picks the type of the object put into the array. On writing, each item's runtime
        ''' type picks the name, so a PointType item comes out as InstrumentPoint. An item of a type
        ''' not listed here makes serialization fail with InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Backsight", GetType(Backsight)),
        System.Xml.Serialization.XmlElementAttribute("ControlChecks", GetType(ControlChecks)),
        System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
        System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),
        System.Xml.Serialization.XmlElementAttribute("InstrumentPoint", GetType(PointType)),
        System.Xml.Serialization.XmlElementAttribute("ObservationGroup", GetType(ObservationGroup)),
        System.Xml.Serialization.XmlElementAttribute("RawObservation", GetType(RawObservation)),
        System.Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an xs:ID, which the schema requires to be unique within the document and
        ''' usable as the target of IDREF attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' xs:IDREF that should name the id of another element in the same document. The serializer
        ''' does not resolve it, so it stays a plain string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>
        Public Property instrumentDetailsID() As String
            Get
                Return Me.instrumentDetailsIDField
            End Get
            Set
                Me.instrumentDetailsIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property stationName() As String
            Get
                Return Me.stationNameField
            End Get
            Set
                Me.stationNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property instrumentHeight() As Double
            Get
                Return Me.instrumentHeightField
            End Get
            Set
                Me.instrumentHeightField = value
            End Set
        End Property

        ''' <summary>
        ''' Example of the Specified pattern: setting orientationAzimuth to 45 without setting
        ''' orientationAzimuthSpecified to True writes no orientationAzimuth attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property orientationAzimuth() As Double
            Get
                Return Me.orientationAzimuthField
            End Get
            Set
                Me.orientationAzimuthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property orientationAzimuthSpecified() As Boolean
            Get
                Return Me.orientationAzimuthFieldSpecified
            End Get
            Set
                Me.orientationAzimuthFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property circleAzimuth() As Double
            Get
                Return Me.circleAzimuthField
            End Get
            Set
                Me.circleAzimuthField = value
            End Set
        End Property

        ''' <summary>
        ''' Without this flag a circleAzimuth of 0 could not be told apart from an absent one after
        ''' reading.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property circleAzimuthSpecified() As Boolean
            Get
                Return Me.circleAzimuthFieldSpecified
            End Get
            Set
                Me.circleAzimuthFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property status() As observationStatusType
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        ''' <summary>
        ''' Reading a file without a status attribute leaves this False and status at the enum's
        ''' default member.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same layout as InstrumentSetup. Here, though, instrumentHeight is optional, with its own
    ''' Specified flag, and Items accepts fewer child kinds: no ControlChecks and no
    ''' ObservationGroup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class LaserSetup
        Inherits Object

        Private itemsField() As Object

        Private idField As String

        Private stationNameField As String

        Private instrumentHeightField As Double

        Private instrumentHeightFieldSpecified As Boolean

        Private laserDetailsIDField As String

        Private magDeclinationField As Double

        Private magDeclinationFieldSpecified As Boolean

        ''' <summary>
        ''' Name-to-type mapping for the mixed children. An item of a type not listed here, for
        ''' example a ControlChecks carried over from an InstrumentSetup, cannot be serialized in
        ''' this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Backsight", GetType(Backsight)),
        System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
        System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),
        System.Xml.Serialization.XmlElementAttribute("InstrumentPoint", GetType(PointType)),
        System.Xml.Serialization.XmlElementAttribute("RawObservation", GetType(RawObservation)),
        System.Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property stationName() As String
            Get
                Return Me.stationNameField
            End Get
            Set
                Me.stationNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property instrumentHeight() As Double
            Get
                Return Me.instrumentHeightField
            End Get
            Set
                Me.instrumentHeightField = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike InstrumentSetup, a laser setup only writes instrumentHeight when this flag is
        ''' True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property instrumentHeightSpecified() As Boolean
            Get
                Return Me.instrumentHeightFieldSpecified
            End Get
            Set
                Me.instrumentHeightFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' IDREF kept as an unresolved string, like instrumentDetailsID on InstrumentSetup.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>
        Public Property laserDetailsID() As String
            Get
                Return Me.laserDetailsIDField
            End Get
            Set
                Me.laserDetailsIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property magDeclination() As Double
            Get
                Return Me.magDeclinationField
            End Get
            Set
                Me.magDeclinationField = value
            End Set
        End Property

        ''' <summary>
        ''' Gate for magDeclination; it follows the same rule as the other Specified flags.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property magDeclinationSpecified() As Boolean
            Get
                Return Me.magDeclinationFieldSpecified
            End Get
            Set
                Me.magDeclinationFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Monument record whose string attributes are simply left out when Nothing. Its two dates need
    ''' Specified flags, because a Date cannot be Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class SurveyMonument
        Inherits Object

        ''' <summary>
        ''' Backing array for the Feature children; Nothing and an empty array both produce no
        ''' Feature elements.
        ''' </summary>
        Private featureField() As Feature

        Private mntRefField As String

        Private purposeField As String

        Private stateField As String

        Private adoptedSurveyField As String

        Private disturbedMonumentField As String

        Private disturbedDateField As Date

        Private disturbedDateFieldSpecified As Boolean

        Private disturbedAnnotationField As String

        Private replacedMonumentField As String

        Private replacedDateField As Date

        Private replacedDateFieldSpecified As Boolean

        Private replacedAnnotationField As String

        ''' <summary>
        ''' XmlElement on an array property flattens it, so each Feature is written as a direct
        ''' child with no wrapping element, and repeated Feature children are gathered into this
        ''' array on reading.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property mntRef() As String
            Get
                Return Me.mntRefField
            End Get
            Set
                Me.mntRefField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property purpose() As String
            Get
                Return Me.purposeField
            End Get
            Set
                Me.purposeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property adoptedSurvey() As String
            Get
                Return Me.adoptedSurveyField
            End Get
            Set
                Me.adoptedSurveyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property disturbedMonument() As String
            Get
                Return Me.disturbedMonumentField
            End Get
            Set
                Me.disturbedMonumentField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType date writes only the calendar date, in yyyy-MM-dd form. Any time of day is
        ''' dropped, and a value read back has a time of midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>
        Public Property disturbedDate() As Date
            Get
                Return Me.disturbedDateField
            End Get
            Set
                Me.disturbedDateField = value
            End Set
        End Property

        ''' <summary>
        ''' Only when this is True is disturbedDate written, so an unset date does not appear as the
        ''' Date default.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property disturbedDateSpecified() As Boolean
            Get
                Return Me.disturbedDateFieldSpecified
            End Get
            Set
                Me.disturbedDateFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property disturbedAnnotation() As String
            Get
                Return Me.disturbedAnnotationField
            End Get
            Set
                Me.disturbedAnnotationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property replacedMonument() As String
            Get
                Return Me.replacedMonumentField
            End Get
            Set
                Me.replacedMonumentField = value
            End Set
        End Property

        ''' <summary>
        ''' Date-only attribute, formatted and read the same way as disturbedDate.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>
        Public Property replacedDate() As Date
            Get
                Return Me.replacedDateField
            End Get
            Set
                Me.replacedDateField = value
            End Set
        End Property

        ''' <summary>
        ''' Gate for replacedDate; its reading and writing behaviour matches disturbedDateSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property replacedDateSpecified() As Boolean
            Get
                Return Me.replacedDateFieldSpecified
            End Get
            Set
                Me.replacedDateFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property replacedAnnotation() As String
            Get
                Return Me.replacedAnnotationField
            End Get
            Set
                Me.replacedAnnotationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Container whose only content is a list of P children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Pnts
        Inherits Object

        Private pField() As P

        ''' <summary>
        ''' Flattened array: each P is a direct child of Pnts, in array order, and an empty or
        ''' Nothing array yields an empty Pnts element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("P")>
        Public Property P() As P()
            Get
                Return Me.pField
            End Get
            Set
                Me.pField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' PI entry of an alignment, held as an ordered list of mixed children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class AlignPI
        Inherits Object

        Private itemsField() As Object

        ''' <summary>
        ''' PI maps to PointType. Station maps to Double, so a Station child's text is parsed as
        ''' xs:double and stored as a boxed Double in Items. Any Double item is written back as a
        ''' Station element, and the item order decides the element order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ConnSpiral", GetType(ConnSpiral)),
        System.Xml.Serialization.XmlElementAttribute("Curve1", GetType(Curve1)),
        System.Xml.Serialization.XmlElementAttribute("Curve2", GetType(Curve2)),
        System.Xml.Serialization.XmlElementAttribute("InSpiral", GetType(InSpiral)),
        System.Xml.Serialization.XmlElementAttribute("OutSpiral", GetType(OutSpiral)),
        System.Xml.Serialization.XmlElementAttribute("PI", GetType(PointType)),
        System.Xml.Serialization.XmlElementAttribute("Station", GetType(Double))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class

End Namespace
