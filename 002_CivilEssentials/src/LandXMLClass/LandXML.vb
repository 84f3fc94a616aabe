' Defines XmlSerializer-mapped classes for five LandXML 1.2 elements: instrument setups, laser
' setups, survey monuments, point lists and alignment PI groups. Each class is a plain container
' whose private fields back public properties. The attributes on those properties tell the
' serializer which values become XML attributes, which become child elements, and which Boolean
' flags decide whether an optional value is written. The classes reference further LandXML types
' through element arrays, so a whole document tree is read or written through these attributes
' alone.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' Maps the LandXML InstrumentSetup element; it may serve as a document root or appear as a
    ''' child, and all of its child elements land in Items in document order.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
     XmlRootAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class InstrumentSetup


        Private itemsField() As Object
        Private idField As String
        Private instrumentDetailsIDField As String
        Private stationNameField As String
        Private instrumentHeightField As Double
        Private orientationAzimuthField As Double
        ''' <summary>
        ''' Defaults to False, so a new setup writes no orientationAzimuth even though the Double
        ''' field holds 0.
        ''' </summary>
        Private orientationAzimuthFieldSpecified As Boolean
        Private circleAzimuthField As Double
        Private circleAzimuthFieldSpecified As Boolean
        Private statusField As observationStatusType
        Private statusFieldSpecified As Boolean

        ''' <summary>
        ''' When writing, the serializer picks each element name from the item's runtime type; when
        ''' reading, it picks the type from the element name. An item of any type not listed makes
        ''' serialization throw, and InstrumentPoint elements read back as PointType.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Backsight", GetType(Backsight)),
         Xml.Serialization.XmlElementAttribute("ControlChecks", GetType(ControlChecks)),
         Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
         Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),
         Xml.Serialization.XmlElementAttribute("InstrumentPoint", GetType(PointType)),
         Xml.Serialization.XmlElementAttribute("ObservationGroup", GetType(ObservationGroup)),
         Xml.Serialization.XmlElementAttribute("RawObservation", GetType(RawObservation)),
         Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(value As Object())
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an xs:ID attribute, which the schema requires to be unique in the document;
        ''' other elements refer to this setup by IDREF strings equal to it.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' An IDREF to the id of an instrument details element elsewhere in the same file; the
        ''' serializer keeps it as plain text and does not resolve it to an object.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>
        Public Property instrumentDetailsID() As String
            Get
                Return Me.instrumentDetailsIDField
            End Get
            Set(value As String)
                Me.instrumentDetailsIDField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property stationName() As String
            Get
                Return Me.stationNameField
            End Get
            Set(value As String)
                Me.stationNameField = value
            End Set
        End Property

        ''' <summary>
        ''' This property has no Specified partner, so the attribute is always written, as 0 if
        ''' never assigned, and an absent attribute reads back as 0.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property instrumentHeight() As Double
            Get
                Return Me.instrumentHeightField
            End Get
            Set(value As Double)
                Me.instrumentHeightField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property orientationAzimuth() As Double
            Get
                Return Me.orientationAzimuthField
            End Get
            Set(value As Double)
                Me.orientationAzimuthField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. By the serializer's naming rule it gates
        ''' orientationAzimuth: set it True to write the attribute, and the reader sets it True when
        ''' the attribute is present.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property orientationAzimuthSpecified() As Boolean
            Get
                Return Me.orientationAzimuthFieldSpecified
            End Get
            Set(value As Boolean)
                Me.orientationAzimuthFieldSpecified = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property circleAzimuth() As Double
            Get
                Return Me.circleAzimuthField
            End Get
            Set(value As Double)
                Me.circleAzimuthField = value
            End Set
        End Property

        ''' <summary>
        ''' The same rule applies to circleAzimuth: assigning circleAzimuth alone does not make it
        ''' appear in the output.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property circleAzimuthSpecified() As Boolean
            Get
                Return Me.circleAzimuthFieldSpecified
            End Get
            Set(value As Boolean)
                Me.circleAzimuthFieldSpecified = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property status() As observationStatusType
            Get
                Return Me.statusField
            End Get
            Set(value As observationStatusType)
                Me.statusField = value
            End Set
        End Property

        ''' <summary>
        ''' Gates status, so a setup that never assigned one is not written out with the enum's
        ''' default value.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set(value As Boolean)
                Me.statusFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps LaserSetup. It shares the Items, id and stationName layout of InstrumentSetup but
    ''' accepts six child element kinds, and unlike InstrumentSetup it makes instrumentHeight
    ''' optional.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
     XmlRoot(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class LaserSetup

        Private itemsField() As Object
        Private idField As String
        Private stationNameField As String
        Private instrumentHeightField As Double
        ''' <summary>
        ''' The height here is written only while this flag is True, so a laser setup can omit it
        ''' entirely.
        ''' </summary>
        Private instrumentHeightFieldSpecified As Boolean
        Private laserDetailsIDField As String
        Private magDeclinationField As Double
        Private magDeclinationFieldSpecified As Boolean

        ''' <summary>
        ''' ControlChecks and ObservationGroup are not listed here, so items of those types cannot
        ''' be serialized in this array.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Backsight", GetType(Backsight)),
         Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
         Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),
         Xml.Serialization.XmlElementAttribute("InstrumentPoint", GetType(PointType)),
         Xml.Serialization.XmlElementAttribute("RawObservation", GetType(RawObservation)),
         Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(value As Object())
                Me.itemsField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(value As String)
                Me.idField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property stationName() As String
            Get
                Return Me.stationNameField
            End Get
            Set(value As String)
                Me.stationNameField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property instrumentHeight() As Double
            Get
                Return Me.instrumentHeightField
            End Get
            Set(value As Double)
                Me.instrumentHeightField = value
            End Set
        End Property

        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property instrumentHeightSpecified() As Boolean
            Get
                Return Me.instrumentHeightFieldSpecified
            End Get
            Set(value As Boolean)
                Me.instrumentHeightFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' An IDREF to a laser details element's id, kept as plain text.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")>
        Public Property laserDetailsID() As String
            Get
                Return Me.laserDetailsIDField
            End Get
            Set(value As String)
                Me.laserDetailsIDField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property magDeclination() As Double
            Get
                Return Me.magDeclinationField
            End Get
            Set(value As Double)
                Me.magDeclinationField = value
            End Set
        End Property

        ''' <summary>
        ''' magDeclination is written only while this flag is True, and it reads back True only when
        ''' the attribute was present.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property magDeclinationSpecified() As Boolean
            Get
                Return Me.magDeclinationFieldSpecified
            End Get
            Set(value As Boolean)
                Me.magDeclinationFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps SurveyMonument: Feature children plus string attributes for the monument's reference,
    ''' purpose and state, and for any disturbance or replacement, each of which has an optional
    ''' date.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
     XmlRoot(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class SurveyMonument

        Private featureField() As Feature
        Private mntRefField As String
        Private purposeField As String
        Private stateField As String
        Private adoptedSurveyField As String
        Private disturbedMonumentField As String
        Private disturbedDateField As Date
        ''' <summary>
        ''' Defaults to False, so a new monument writes no disturbedDate even though the Date field
        ''' holds DateTime.MinValue.
        ''' </summary>
        Private disturbedDateFieldSpecified As Boolean
        Private disturbedAnnotationField As String
        Private replacedMonumentField As String
        Private replacedDateField As Date
        Private replacedDateFieldSpecified As Boolean
        Private replacedAnnotationField As String

        ''' <summary>
        ''' Each array entry is written as its own Feature element directly under SurveyMonument,
        ''' with no wrapping element.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(value As Feature())
                Me.featureField = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes left as Nothing are simply not written, which is why none of them
        ''' needs a Specified flag.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property mntRef() As String
            Get
                Return Me.mntRefField
            End Get
            Set(value As String)
                Me.mntRefField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property purpose() As String
            Get
                Return Me.purposeField
            End Get
            Set(value As String)
                Me.purposeField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(value As String)
                Me.stateField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property adoptedSurvey() As String
            Get
                Return Me.adoptedSurveyField
            End Get
            Set(value As String)
                Me.adoptedSurveyField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property disturbedMonument() As String
            Get
                Return Me.disturbedMonumentField
            End Get
            Set(value As String)
                Me.disturbedMonumentField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType date writes only the calendar part, as yyyy-MM-dd, so any time of day in the
        ''' value is dropped; the attribute is written only while disturbedDateSpecified is True.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute(DataType:="date")>
        Public Property disturbedDate() As Date
            Get
                Return Me.disturbedDateField
            End Get
            Set(value As Date)
                Me.disturbedDateField = value
            End Set
        End Property

        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property disturbedDateSpecified() As Boolean
            Get
                Return Me.disturbedDateFieldSpecified
            End Get
            Set(value As Boolean)
                Me.disturbedDateFieldSpecified = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property disturbedAnnotation() As String
            Get
                Return Me.disturbedAnnotationField
            End Get
            Set(value As String)
                Me.disturbedAnnotationField = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property replacedMonument() As String
            Get
                Return Me.replacedMonumentField
            End Get
            Set(value As String)
                Me.replacedMonumentField = value
            End Set
        End Property

        ''' <summary>
        ''' The same date rule as disturbedDate applies: only the calendar part is written, and only
        ''' while replacedDateSpecified is True.
        ''' </summary>
        <Xml.Serialization.XmlAttributeAttribute(DataType:="date")>
        Public Property replacedDate() As Date
            Get
                Return Me.replacedDateField
            End Get
            Set(value As Date)
                Me.replacedDateField = value
            End Set
        End Property

        <Xml.Serialization.XmlIgnoreAttribute()>
        Public Property replacedDateSpecified() As Boolean
            Get
                Return Me.replacedDateFieldSpecified
            End Get
            Set(value As Boolean)
                Me.replacedDateFieldSpecified = value
            End Set
        End Property

        <Xml.Serialization.XmlAttributeAttribute()>
        Public Property replacedAnnotation() As String
            Get
                Return Me.replacedAnnotationField
            End Get
            Set(value As String)
                Me.replacedAnnotationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps Pnts, a flat list of P elements.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
     XmlRoot(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Pnts

        Private pField() As P

        ''' <summary>
        ''' Each entry is written as a sibling P element directly under Pnts; a Nothing array writes
        ''' an empty Pnts element.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("P")>
        Public Property P() As P()
            Get
                Return Me.pField
            End Get
            Set(value As P())
                Me.pField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Maps AlignPI, which keeps PI points, curves, spirals and stations together in one ordered
    ''' array.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
     XmlRoot(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class AlignPI

        Private itemsField() As Object

        ''' <summary>
        ''' Station items arrive as boxed Double values and PI items as PointType, so code reading
        ''' Items must test each entry's type; the element name itself is not kept.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("ConnSpiral", GetType(ConnSpiral)),
         Xml.Serialization.XmlElementAttribute("Curve1", GetType(Curve1)),
         Xml.Serialization.XmlElementAttribute("Curve2", GetType(Curve2)),
         Xml.Serialization.XmlElementAttribute("InSpiral", GetType(InSpiral)),
         Xml.Serialization.XmlElementAttribute("OutSpiral", GetType(OutSpiral)),
         Xml.Serialization.XmlElementAttribute("PI", GetType(PointType)),
         Xml.Serialization.XmlElementAttribute("Station", GetType(Double))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(value As Object())
                Me.itemsField = value
            End Set
        End Property
    End Class

End Namespace
