' Plain data classes that XmlSerializer reads from and writes to LandXML survey elements: GPS
' setups, positions, vectors, their two levels of quality-control data, target setups, point
' results and test observations. None of them holds logic beyond field-backed get/set properties.
' The attribute on each property decides whether its value travels as an XML attribute, as a child
' element, or not at all. Optional numeric, date and enum values are paired with a Boolean
' Specified flag that the serializer reads on write and sets on read, so callers must keep each
' value and its flag in step. Classes link by containment (GPSSetup.Items holds GPSPosition and
' TargetSetup objects; GPSPosition and GPSVector hold the QC classes) and by ID and IDREF strings
' that nothing here resolves.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' Mean horizontal angle, zenith angle and slope distance, each with a standard deviation, tied
    ''' to two setups by IDREF strings. XmlType with AnonymousType and XmlRoot let the class be read
    ''' or written either as a nested element or as a document root in the LandXML namespace.
    ''' IsNullable False keeps a Nothing root from being written as an xsi:nil element.
    ''' DebuggerStepThrough makes the debugger skip over the accessors, so a breakpoint must sit
    ''' inside one to stop there.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class PointResults

#Region "Fields"
        ''' <summary>
        ''' No XML attribute is on the matching property, so this is written as a TargetPoint child
        ''' element; Nothing leaves the element out.
        ''' </summary>
        Private targetPointField As PointType

        ''' <summary>
        ''' Feature and FieldNote children in document order, mixed freely; Nothing or an empty
        ''' array writes no child elements.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' IDREF text naming the setup the results belong to; Nothing leaves the attribute out.
        ''' </summary>
        Private setupIDField As String

        Private targetSetupIDField As String

        ''' <summary>
        ''' Every Double below that has a Specified partner is optional in the XML; the value alone
        ''' does not decide whether it is written.
        ''' </summary>
        Private meanHorizAngleField As Double

        ''' <summary>
        ''' Defaults to False, so assigning meanHorizAngle alone drops it on write. On read the
        ''' serializer sets it True only when the attribute is present, which is the only way to
        ''' tell a real 0 from a missing attribute.
        ''' </summary>
        Private meanHorizAngleFieldSpecified As Boolean

        Private horizStdDeviationField As Double

        Private horizStdDeviationFieldSpecified As Boolean

        Private meanzenithAngleField As Double

        Private meanzenithAngleFieldSpecified As Boolean

        Private vertStdDeviationField As Double

        Private vertStdDeviationFieldSpecified As Boolean

        Private meanSlopeDistanceField As Double

        Private meanSlopeDistanceFieldSpecified As Boolean

        Private slopeDistanceStdDeviationField As Double

        Private slopeDistanceStdDeviationFieldSpecified As Boolean

#End Region

        ''' <summary>
        ''' The serializer writes child elements in member declaration order, so TargetPoint comes
        ''' out before any Items.
        ''' </summary>
        Public Property TargetPoint() As PointType
            Get
                Return Me.targetPointField
            End Get
            Set
                Me.targetPointField = value
            End Set
        End Property

        ''' <summary>
        ''' Each XmlElement attribute pairs an element name with a type. On read, a Feature or
        ''' FieldNote element becomes an object of that class in this array. On write, the runtime
        ''' type of each entry picks the element name, and an entry of any other type makes
        ''' serialization fail with an exception.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)) _
        > _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType IDREF marks this as a reference to another element's ID. It stays a plain
        ''' string, and nothing here checks that an element with that ID exists.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property setupID() As String
            Get
                Return Me.setupIDField
            End Get
            Set
                Me.setupIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of setupID; either may be set without the other, and Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property targetSetupID() As String
            Get
                Return Me.targetSetupIDField
            End Get
            Set
                Me.targetSetupIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Round-trips only while meanHorizAngleSpecified is True. The number is stored exactly as
        ''' read, with no unit conversion here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property meanHorizAngle() As Double
            Get
                Return Me.meanHorizAngleField
            End Get
            Set
                Me.meanHorizAngleField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML itself. XmlSerializer finds it by the name
        ''' pattern of member name plus Specified and uses it to decide whether meanHorizAngle is
        ''' emitted.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property meanHorizAngleSpecified() As Boolean
            Get
                Return Me.meanHorizAngleFieldSpecified
            End Get
            Set
                Me.meanHorizAngleFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with horizStdDeviationSpecified. Setting the value to 0.005 with the flag True
        ''' writes horizStdDeviation="0.005"; with the flag False nothing is written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property horizStdDeviation() As Double
            Get
                Return Me.horizStdDeviationField
            End Get
            Set
                Me.horizStdDeviationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property horizStdDeviationSpecified() As Boolean
            Get
                Return Me.horizStdDeviationFieldSpecified
            End Get
            Set
                Me.horizStdDeviationFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as the horizontal angle. A 0 with the flag True is written as "0", so a
        ''' zenith angle of zero is still distinguishable from an absent one.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property meanzenithAngle() As Double
            Get
                Return Me.meanzenithAngleField
            End Get
            Set
                Me.meanzenithAngleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property meanzenithAngleSpecified() As Boolean
            Get
                Return Me.meanzenithAngleFieldSpecified
            End Get
            Set
                Me.meanzenithAngleFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; read it only when vertStdDeviationSpecified is True, since otherwise it holds
        ''' the Double default 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property vertStdDeviation() As Double
            Get
                Return Me.vertStdDeviationField
            End Get
            Set
                Me.vertStdDeviationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property vertStdDeviationSpecified() As Boolean
            Get
                Return Me.vertStdDeviationFieldSpecified
            End Get
            Set
                Me.vertStdDeviationFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional distance value whose presence is carried by meanSlopeDistanceSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property meanSlopeDistance() As Double
            Get
                Return Me.meanSlopeDistanceField
            End Get
            Set
                Me.meanSlopeDistanceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property meanSlopeDistanceSpecified() As Boolean
            Get
                Return Me.meanSlopeDistanceFieldSpecified
            End Get
            Set
                Me.meanSlopeDistanceFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of meanSlopeDistance; a document may carry the deviation without the mean or
        ''' the mean without the deviation.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property slopeDistanceStdDeviation() As Double
            Get
                Return Me.slopeDistanceStdDeviationField
            End Get
            Set
                Me.slopeDistanceStdDeviationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property slopeDistanceStdDeviationSpecified() As Boolean
            Get
                Return Me.slopeDistanceStdDeviationFieldSpecified
            End Get
            Set
                Me.slopeDistanceStdDeviationFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Extends RawObservationType with four rod readings, two for each of two setups. The
    ''' serializer writes the base type's members before these. The XmlRoot attribute lets a
    ''' TestObservation also be read or written as a standalone document.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class TestObservation
        Inherits RawObservationType

#Region "Fields"
        ''' <summary>
        ''' Each reading has its own Specified flag, so any subset may appear, for example
        ''' setup1RodA and setup2RodB only.
        ''' </summary>
        Private setup1RodAField As Double

        ''' <summary>
        ''' False until set by the caller or by reading a document that has setup1RodA.
        ''' </summary>
        Private setup1RodAFieldSpecified As Boolean

        Private setup1RodBField As Double

        Private setup1RodBFieldSpecified As Boolean

        Private setup2RodAField As Double

        Private setup2RodAFieldSpecified As Boolean

        Private setup2RodBField As Double

        Private setup2RodBFieldSpecified As Boolean
#End Region

        ''' <summary>
        ''' Setting setup1RodA to 1.234 and setup1RodASpecified to True writes setup1RodA="1.234";
        ''' leaving the flag False writes nothing, even though the value is stored.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setup1RodA() As Double
            Get
                Return Me.setup1RodAField
            End Get
            Set
                Me.setup1RodAField = value
            End Set
        End Property

        ''' <summary>
        ''' Ignored as XML; it only controls whether setup1RodA is emitted.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property setup1RodASpecified() As Boolean
            Get
                Return Me.setup1RodAFieldSpecified
            End Get
            Set
                Me.setup1RodAFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional like setup1RodA, governed by setup1RodBSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setup1RodB() As Double
            Get
                Return Me.setup1RodBField
            End Get
            Set
                Me.setup1RodBField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property setup1RodBSpecified() As Boolean
            Get
                Return Me.setup1RodBFieldSpecified
            End Get
            Set
                Me.setup1RodBFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The second setup's readings follow the same value-and-flag rule as the first.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setup2RodA() As Double
            Get
                Return Me.setup2RodAField
            End Get
            Set
                Me.setup2RodAField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property setup2RodASpecified() As Boolean
            Get
                Return Me.setup2RodAFieldSpecified
            End Get
            Set
                Me.setup2RodAFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Governed by setup2RodBSpecified; nothing here relates it to the other three readings.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setup2RodB() As Double
            Get
                Return Me.setup2RodBField
            End Get
            Set
                Me.setup2RodBField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property setup2RodBSpecified() As Boolean
            Get
                Return Me.setup2RodBFieldSpecified
            End Get
            Set
                Me.setup2RodBFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A single GPS-derived position. WGS latitude, longitude and height are always written as
    ''' attributes. Optional level-1 and level-2 QC blocks go out as child elements. An IDREF ties
    ''' the position to its setup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class GPSPosition

#Region "Fields"
        ''' <summary>
        ''' Written as a TargetPoint child element; Nothing omits it.
        ''' </summary>
        Private targetPointField As PointType

        ''' <summary>
        ''' The two QC levels are separate optional children. Either, both or neither may be set,
        ''' and nothing here requires one before the other.
        ''' </summary>
        Private gPSQCInfoLevel1Field As GPSQCInfoLevel1

        Private gPSQCInfoLevel2Field As GPSQCInfoLevel2

        ''' <summary>
        ''' Feature and FieldNote children only; GPSPosition does not accept other element types
        ''' here.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' IDREF text; Nothing omits the attribute.
        ''' </summary>
        Private setupIDField As String

        ''' <summary>
        ''' Ordinary string attribute with no ID data type, so the serializer treats it as plain
        ''' text.
        ''' </summary>
        Private setIDField As String

        ''' <summary>
        ''' These three doubles have no Specified partner, so they are always written. A position
        ''' never assigned writes wgsHeight="0", wgsLatitude="0" and wgsLongitude="0" rather than
        ''' omitting them.
        ''' </summary>
        Private wgsHeightField As Double

        Private wgsLatitudeField As Double

        Private wgsLongitudeField As Double

        ''' <summary>
        ''' A String here, whereas GPSVector.purpose is the purposeType enum; copying between the
        ''' two needs an explicit conversion.
        ''' </summary>
        Private purposeField As String

        ''' <summary>
        ''' An array mapped to a single attribute. The serializer joins entries with spaces on write
        ''' and splits on whitespace on read, so {"A1","B2"} becomes coordGeomRefs="A1 B2", and an
        ''' entry that contains a space comes back as two.
        ''' </summary>
        Private coordGeomRefsField() As String

        ''' <summary>
        ''' Plain string attribute without an ID data type; Nothing omits it.
        ''' </summary>
        Private pntRefField As String

#End Region

        Public Property TargetPoint() As PointType
            Get
                Return Me.targetPointField
            End Get
            Set
                Me.targetPointField = value
            End Set
        End Property

        ''' <summary>
        ''' The property and its type share a name; it is written as a GPSQCInfoLevel1 child element
        ''' when not Nothing.
        ''' </summary>
        Public Property GPSQCInfoLevel1() As GPSQCInfoLevel1
            Get
                Return Me.gPSQCInfoLevel1Field
            End Get
            Set
                Me.gPSQCInfoLevel1Field = value
            End Set
        End Property

        Public Property GPSQCInfoLevel2() As GPSQCInfoLevel2
            Get
                Return Me.gPSQCInfoLevel2Field
            End Get
            Set
                Me.gPSQCInfoLevel2Field = value
            End Set
        End Property

        ''' <summary>
        ''' A Feature or FieldNote element becomes an object of that class in this array. Any other
        ''' type here fails on write.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text; matching it against a setup's id is left to callers.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property setupID() As String
            Get
                Return Me.setupIDField
            End Get
            Set
                Me.setupIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setID() As String
            Get
                Return Me.setIDField
            End Get
            Set
                Me.setIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Always serialized, since there is no Specified flag; check for a real value before
        ''' relying on 0 meaning sea level or unset.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property wgsHeight() As Double
            Get
                Return Me.wgsHeightField
            End Get
            Set
                Me.wgsHeightField = value
            End Set
        End Property

        ''' <summary>
        ''' Always serialized with wgsLongitude and wgsHeight; the stored number is taken as read,
        ''' with no range check.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property wgsLatitude() As Double
            Get
                Return Me.wgsLatitudeField
            End Get
            Set
                Me.wgsLatitudeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property wgsLongitude() As Double
            Get
                Return Me.wgsLongitudeField
            End Get
            Set
                Me.wgsLongitudeField = value
            End Set
        End Property

        ''' <summary>
        ''' Free text; Nothing omits the attribute, and an empty string writes purpose="".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property purpose() As String
            Get
                Return Me.purposeField
            End Get
            Set
                Me.purposeField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing omits the attribute. An empty array may still write an empty attribute, so use
        ''' Nothing when there are no references.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property coordGeomRefs() As String()
            Get
                Return Me.coordGeomRefsField
            End Get
            Set
                Me.coordGeomRefsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pntRef() As String
            Get
                Return Me.pntRefField
            End Get
            Set
                Me.pntRefField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Summary GPS quality: solution type and frequency as enums, a satellite count, and RDOP.
    ''' Every value is optional on write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class GPSQCInfoLevel1

#Region "Fields"
        ''' <summary>
        ''' Serialized as the enum member's name, or its XmlEnum name if the enum declares one. On
        ''' read, a name that the enum lacks makes deserialization fail.
        ''' </summary>
        Private gPSSolnTypeField As GPSSolutionTypeEnum

        ''' <summary>
        ''' Needed because an enum cannot be Nothing; without the flag the first enum value would
        ''' always be written.
        ''' </summary>
        Private gPSSolnTypeFieldSpecified As Boolean

        Private gPSSolnFreqField As GPSSolutionFrequencyEnum

        Private gPSSolnFreqFieldSpecified As Boolean

        ''' <summary>
        ''' A String carrying DataType integer. Because xs:integer is unbounded, the value stays
        ''' text here, and callers must parse it themselves (Integer.Parse("7") gives 7). Nothing
        ''' omits the attribute, so no Specified flag is needed.
        ''' </summary>
        Private nbrSatellitesField As String

        ''' <summary>
        ''' Optional Double governed by rDOPFieldSpecified.
        ''' </summary>
        Private rDOPField As Double

        Private rDOPFieldSpecified As Boolean

#End Region

        ''' <summary>
        ''' Written only while GPSSolnTypeSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property GPSSolnType() As GPSSolutionTypeEnum
            Get
                Return Me.gPSSolnTypeField
            End Get
            Set
                Me.gPSSolnTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property GPSSolnTypeSpecified() As Boolean
            Get
                Return Me.gPSSolnTypeFieldSpecified
            End Get
            Set
                Me.gPSSolnTypeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same enum-plus-flag rule as GPSSolnType, with its own flag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property GPSSolnFreq() As GPSSolutionFrequencyEnum
            Get
                Return Me.gPSSolnFreqField
            End Get
            Set
                Me.gPSSolnFreqField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property GPSSolnFreqSpecified() As Boolean
            Get
                Return Me.gPSSolnFreqFieldSpecified
            End Get
            Set
                Me.gPSSolnFreqFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The text is kept as given; a value such as "12" is not range checked here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
        Public Property nbrSatellites() As String
            Get
                Return Me.nbrSatellitesField
            End Get
            Set
                Me.nbrSatellitesField = value
            End Set
        End Property

        ''' <summary>
        ''' Read it only when RDOPSpecified is True; otherwise it is the default 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property RDOP() As Double
            Get
                Return Me.rDOPField
            End Get
            Set
                Me.rDOPField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property RDOPSpecified() As Boolean
            Get
                Return Me.rDOPFieldSpecified
            End Get
            Set
                Me.rDOPFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Detailed QC for one solution: six covariance terms, solution type and frequency, RMS, ratio,
    ''' reference variance, satellite count, and start and stop times. All of these are optional
    ''' attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class GPSQCInfoLevel2

#Region "Fields"
        ''' <summary>
        ''' Each of the six covariance terms has its own flag, so any subset can be written. Nothing
        ''' here checks that the set is complete before the values are used.
        ''' </summary>
        Private covarianceXXField As Double

        Private covarianceXXFieldSpecified As Boolean

        Private covarianceXYField As Double

        Private covarianceXYFieldSpecified As Boolean

        Private covarianceXZField As Double

        Private covarianceXZFieldSpecified As Boolean

        Private covarianceYYField As Double

        Private covarianceYYFieldSpecified As Boolean

        Private covarianceYZField As Double

        Private covarianceYZFieldSpecified As Boolean

        Private covarianceZZField As Double

        Private covarianceZZFieldSpecified As Boolean

        ''' <summary>
        ''' These repeat fields of the same name in GPSQCInfoLevel1, but the two classes are
        ''' separate objects; a value set on one is not reflected in the other.
        ''' </summary>
        Private gPSSolnTypeField As GPSSolutionTypeEnum

        Private gPSSolnTypeFieldSpecified As Boolean

        Private gPSSolnFreqField As GPSSolutionFrequencyEnum

        Private gPSSolnFreqFieldSpecified As Boolean

        Private rMSField As Double

        Private rMSFieldSpecified As Boolean

        Private ratioField As Double

        Private ratioFieldSpecified As Boolean

        Private referenceVarianceField As Double

        Private referenceVarianceFieldSpecified As Boolean

        ''' <summary>
        ''' Unbounded integer kept as text, as in GPSQCInfoLevel1; Nothing omits it.
        ''' </summary>
        Private nbrSatellitesField As String

        ''' <summary>
        ''' A Double here, while GPSVector.startTime is a Date. The attribute names match but the
        ''' XML text differs (a number versus an xs:dateTime string), so values cannot be copied
        ''' across without conversion.
        ''' </summary>
        Private startTimeField As Double

        Private startTimeFieldSpecified As Boolean

        Private stopTimeField As Double

        Private stopTimeFieldSpecified As Boolean

#End Region

        ''' <summary>
        ''' Written only when covarianceXXSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceXX() As Double
            Get
                Return Me.covarianceXXField
            End Get
            Set
                Me.covarianceXXField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceXXSpecified() As Boolean
            Get
                Return Me.covarianceXXFieldSpecified
            End Get
            Set
                Me.covarianceXXFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' An off-diagonal term; setting it does not set any other covariance term or flag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceXY() As Double
            Get
                Return Me.covarianceXYField
            End Get
            Set
                Me.covarianceXYField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceXYSpecified() As Boolean
            Get
                Return Me.covarianceXYFieldSpecified
            End Get
            Set
                Me.covarianceXYFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceXZ() As Double
            Get
                Return Me.covarianceXZField
            End Get
            Set
                Me.covarianceXZField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceXZSpecified() As Boolean
            Get
                Return Me.covarianceXZFieldSpecified
            End Get
            Set
                Me.covarianceXZFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceYY() As Double
            Get
                Return Me.covarianceYYField
            End Get
            Set
                Me.covarianceYYField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceYYSpecified() As Boolean
            Get
                Return Me.covarianceYYFieldSpecified
            End Get
            Set
                Me.covarianceYYFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceYZ() As Double
            Get
                Return Me.covarianceYZField
            End Get
            Set
                Me.covarianceYZField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceYZSpecified() As Boolean
            Get
                Return Me.covarianceYZFieldSpecified
            End Get
            Set
                Me.covarianceYZFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The last of the six terms, with the same value-and-flag rule as the others.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property covarianceZZ() As Double
            Get
                Return Me.covarianceZZField
            End Get
            Set
                Me.covarianceZZField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property covarianceZZSpecified() As Boolean
            Get
                Return Me.covarianceZZFieldSpecified
            End Get
            Set
                Me.covarianceZZFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' An enum whose presence is carried by GPSSolnTypeSpecified, independent of the level-1
        ''' class.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property GPSSolnType() As GPSSolutionTypeEnum
            Get
                Return Me.gPSSolnTypeField
            End Get
            Set
                Me.gPSSolnTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property GPSSolnTypeSpecified() As Boolean
            Get
                Return Me.gPSSolnTypeFieldSpecified
            End Get
            Set
                Me.gPSSolnTypeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property GPSSolnFreq() As GPSSolutionFrequencyEnum
            Get
                Return Me.gPSSolnFreqField
            End Get
            Set
                Me.gPSSolnFreqField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property GPSSolnFreqSpecified() As Boolean
            Get
                Return Me.gPSSolnFreqFieldSpecified
            End Get
            Set
                Me.gPSSolnFreqFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; RMSSpecified False means the attribute was absent on read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property RMS() As Double
            Get
                Return Me.rMSField
            End Get
            Set
                Me.rMSField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property RMSSpecified() As Boolean
            Get
                Return Me.rMSFieldSpecified
            End Get
            Set
                Me.rMSFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; a 0 written with ratioSpecified True is indistinguishable in code from an
        ''' unset value unless the flag is checked.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property ratio() As Double
            Get
                Return Me.ratioField
            End Get
            Set
                Me.ratioField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ratioSpecified() As Boolean
            Get
                Return Me.ratioFieldSpecified
            End Get
            Set
                Me.ratioFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Governed by referenceVarianceSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property referenceVariance() As Double
            Get
                Return Me.referenceVarianceField
            End Get
            Set
                Me.referenceVarianceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property referenceVarianceSpecified() As Boolean
            Get
                Return Me.referenceVarianceFieldSpecified
            End Get
            Set
                Me.referenceVarianceFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as text; parse it before doing arithmetic with it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
        Public Property nbrSatellites() As String
            Get
                Return Me.nbrSatellitesField
            End Get
            Set
                Me.nbrSatellitesField = value
            End Set
        End Property

        ''' <summary>
        ''' A numeric time value; nothing here checks that it is not after stopTime.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startTime() As Double
            Get
                Return Me.startTimeField
            End Get
            Set
                Me.startTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property startTimeSpecified() As Boolean
            Get
                Return Me.startTimeFieldSpecified
            End Get
            Set
                Me.startTimeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; its presence is independent of startTime.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property stopTime() As Double
            Get
                Return Me.stopTimeField
            End Get
            Set
                Me.stopTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property stopTimeSpecified() As Boolean
            Get
                Return Me.stopTimeFieldSpecified
            End Get
            Set
                Me.stopTimeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One GPS occupation: its ID, antenna height, station name and description, IDREFs to antenna
    ''' and receiver detail elements, a data link, and optional start and stop times. Its Items
    ''' array is where GPSPosition and TargetSetup children are held.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class GPSSetup

#Region "Fields"
        ''' <summary>
        ''' Holds four allowed types, versus two in the other classes here; a GPSPosition or
        ''' TargetSetup placed in another class's Items fails to serialize.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' The value other elements' IDREF strings must match exactly for them to find this setup.
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' No Specified flag, so it is always written; an unset height writes antennaHeight="0".
        ''' </summary>
        Private antennaHeightField As Double

        Private stationNameField As String

        ''' <summary>
        ''' IDREF text for antenna details; nothing here resolves it.
        ''' </summary>
        Private gPSAntennaDetailsIDField As String

        Private gPSReceiverDetailsIDField As String

        ''' <summary>
        ''' Plain string attribute; its content is not interpreted here.
        ''' </summary>
        Private observationDataLinkField As String

        Private stationDescriptionField As String

        ''' <summary>
        ''' A Double time with a Specified flag, the same form as in GPSQCInfoLevel2 and unlike
        ''' GPSVector's Date.
        ''' </summary>
        Private startTimeField As Double

        Private startTimeFieldSpecified As Boolean

        Private stopTimeField As Double

        Private stopTimeFieldSpecified As Boolean

#End Region

        ''' <summary>
        ''' The element name decides the type on read, so a GPSPosition element becomes a
        ''' GPSPosition object in this array. Entries keep document order and types may interleave,
        ''' so readers must test each entry's type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)), _
         System.Xml.Serialization.XmlElementAttribute("GPSPosition", GetType(GPSPosition)), _
         System.Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType ID. The value should be unique in the document for IDREFs to point at it
        ''' unambiguously; nothing here enforces that.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted, even when never assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property antennaHeight() As Double
            Get
                Return Me.antennaHeightField
            End Get
            Set
                Me.antennaHeightField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property stationName() As String
            Get
                Return Me.stationNameField
            End Get
            Set
                Me.stationNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Points at antenna details by ID; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property GPSAntennaDetailsID() As String
            Get
                Return Me.gPSAntennaDetailsIDField
            End Get
            Set
                Me.gPSAntennaDetailsIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Points at receiver details by ID; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property GPSReceiverDetailsID() As String
            Get
                Return Me.gPSReceiverDetailsIDField
            End Get
            Set
                Me.gPSReceiverDetailsIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property observationDataLink() As String
            Get
                Return Me.observationDataLinkField
            End Get
            Set
                Me.observationDataLinkField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property stationDescription() As String
            Get
                Return Me.stationDescriptionField
            End Get
            Set
                Me.stationDescriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only with startTimeSpecified True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startTime() As Double
            Get
                Return Me.startTimeField
            End Get
            Set
                Me.startTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property startTimeSpecified() As Boolean
            Get
                Return Me.startTimeFieldSpecified
            End Get
            Set
                Me.startTimeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only with stopTimeSpecified True; nothing checks its order against startTime.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property stopTime() As Double
            Get
                Return Me.stopTimeField
            End Get
            Set
                Me.stopTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property stopTimeSpecified() As Boolean
            Get
                Return Me.stopTimeFieldSpecified
            End Get
            Set
                Me.stopTimeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A target setup record: an ID, Feature and FieldNote children, and optional targetHeight,
    ''' edmTargetVertOffset and prismConstant values. When it sits in GPSSetup.Items it is written
    ''' as a TargetSetup element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class TargetSetup

#Region "Fields"
        ''' <summary>
        ''' Feature and FieldNote children only.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' The ID that IDREF strings elsewhere must match exactly.
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' Unlike GPSSetup.antennaHeight, this height has a Specified flag and may be omitted.
        ''' </summary>
        Private targetHeightField As Double

        Private targetHeightFieldSpecified As Boolean

        Private edmTargetVertOffsetField As Double

        Private edmTargetVertOffsetFieldSpecified As Boolean

        ''' <summary>
        ''' Optional; the constant is stored as given, with no sign or unit convention applied here.
        ''' </summary>
        Private prismConstantField As Double

        Private prismConstantFieldSpecified As Boolean

#End Region

        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType ID; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only when targetHeightSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property targetHeight() As Double
            Get
                Return Me.targetHeightField
            End Get
            Set
                Me.targetHeightField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property targetHeightSpecified() As Boolean
            Get
                Return Me.targetHeightFieldSpecified
            End Get
            Set
                Me.targetHeightFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional offset governed by edmTargetVertOffsetSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property edmTargetVertOffset() As Double
            Get
                Return Me.edmTargetVertOffsetField
            End Get
            Set
                Me.edmTargetVertOffsetField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property edmTargetVertOffsetSpecified() As Boolean
            Get
                Return Me.edmTargetVertOffsetFieldSpecified
            End Get
            Set
                Me.edmTargetVertOffsetFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; a prism constant of 0 is written only if prismConstantSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property prismConstant() As Double
            Get
                Return Me.prismConstantField
            End Get
            Set
                Me.prismConstantField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property prismConstantSpecified() As Boolean
            Get
                Return Me.prismConstantFieldSpecified
            End Get
            Set
                Me.prismConstantFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A vector between two setups named by setupID_A and setupID_B. It has components dX, dY and
    ''' dZ, optional QC blocks, precisions, a time span, a purpose and a set ID. The component and
    ''' setup fields are always present in code, while most of the others depend on Specified flags.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class GPSVector

#Region "Fields"
        ''' <summary>
        ''' Written as a TargetPoint child element when not Nothing.
        ''' </summary>
        Private targetPointField As PointType

        ''' <summary>
        ''' Optional QC children, written in declaration order: TargetPoint, level 1, level 2, then
        ''' Items.
        ''' </summary>
        Private gPSQCInfoLevel1Field As GPSQCInfoLevel1

        Private gPSQCInfoLevel2Field As GPSQCInfoLevel2

        Private itemsField() As Object

        ''' <summary>
        ''' These three doubles have no Specified flag and are always written, so a vector never
        ''' assigned writes dX="0" dY="0" dZ="0".
        ''' </summary>
        Private dxField As Double

        Private dyField As Double

        Private dzField As Double

        ''' <summary>
        ''' Two IDREF strings naming the vector's end setups. They are independent, and nothing
        ''' checks that they differ or exist.
        ''' </summary>
        Private setupID_AField As String

        Private setupID_BField As String

        ''' <summary>
        ''' A Date serialized as xs:dateTime; it is omitted unless startTimeFieldSpecified is True.
        ''' </summary>
        Private startTimeField As Date

        Private startTimeFieldSpecified As Boolean

        ''' <summary>
        ''' Same rule as startTime; nothing relates the two values.
        ''' </summary>
        Private endTimeField As Date

        Private endTimeFieldSpecified As Boolean

        ''' <summary>
        ''' Both precisions are optional Doubles with their own flags.
        ''' </summary>
        Private horizontalPrecisionField As Double

        Private horizontalPrecisionFieldSpecified As Boolean

        Private verticalPrecisionField As Double

        Private verticalPrecisionFieldSpecified As Boolean

        ''' <summary>
        ''' An enum, so a Specified flag is needed to leave it out. On read, a value not defined in
        ''' purposeType makes deserialization fail.
        ''' </summary>
        Private purposeField As purposeType

        Private purposeFieldSpecified As Boolean

        ''' <summary>
        ''' Plain string attribute; Nothing omits it.
        ''' </summary>
        Private setIDField As String

        ''' <summary>
        ''' Plain string attribute; its content is not interpreted here.
        ''' </summary>
        Private solutionDataLinkField As String

        ''' <summary>
        ''' Written as one space-separated attribute and split on whitespace when read back.
        ''' </summary>
        Private coordGeomRefsField() As String
#End Region

        Public Property TargetPoint() As PointType
            Get
                Return Me.targetPointField
            End Get
            Set
                Me.targetPointField = value
            End Set
        End Property

        Public Property GPSQCInfoLevel1() As GPSQCInfoLevel1
            Get
                Return Me.gPSQCInfoLevel1Field
            End Get
            Set
                Me.gPSQCInfoLevel1Field = value
            End Set
        End Property

        Public Property GPSQCInfoLevel2() As GPSQCInfoLevel2
            Get
                Return Me.gPSQCInfoLevel2Field
            End Get
            Set
                Me.gPSQCInfoLevel2Field = value
            End Set
        End Property

        ''' <summary>
        ''' Feature and FieldNote only; other types fail on write.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)), _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' A component of the vector, written as given; there is no sign or unit handling here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property dX() As Double
            Get
                Return Me.dxField
            End Get
            Set
                Me.dxField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property dY() As Double
            Get
                Return Me.dyField
            End Get
            Set
                Me.dyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property dZ() As Double
            Get
                Return Me.dzField
            End Get
            Set
                Me.dzField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text; matching it to a GPSSetup id is left to callers.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property setupID_A() As String
            Get
                Return Me.setupID_AField
            End Get
            Set
                Me.setupID_AField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="IDREF")> _
        Public Property setupID_B() As String
            Get
                Return Me.setupID_BField
            End Get
            Set
                Me.setupID_BField = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with startTimeSpecified. Setting a Date without the flag writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property startTime() As Date
            Get
                Return Me.startTimeField
            End Get
            Set
                Me.startTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property startTimeSpecified() As Boolean
            Get
                Return Me.startTimeFieldSpecified
            End Get
            Set
                Me.startTimeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here checks that endTime is after startTime.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property endTime() As Date
            Get
                Return Me.endTimeField
            End Get
            Set
                Me.endTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property endTimeSpecified() As Boolean
            Get
                Return Me.endTimeFieldSpecified
            End Get
            Set
                Me.endTimeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Read only when horizontalPrecisionSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property horizontalPrecision() As Double
            Get
                Return Me.horizontalPrecisionField
            End Get
            Set
                Me.horizontalPrecisionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property horizontalPrecisionSpecified() As Boolean
            Get
                Return Me.horizontalPrecisionFieldSpecified
            End Get
            Set
                Me.horizontalPrecisionFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property verticalPrecision() As Double
            Get
                Return Me.verticalPrecisionField
            End Get
            Set
                Me.verticalPrecisionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property verticalPrecisionSpecified() As Boolean
            Get
                Return Me.verticalPrecisionFieldSpecified
            End Get
            Set
                Me.verticalPrecisionFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the enum name while purposeSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property purpose() As purposeType
            Get
                Return Me.purposeField
            End Get
            Set
                Me.purposeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property purposeSpecified() As Boolean
            Get
                Return Me.purposeFieldSpecified
            End Get
            Set
                Me.purposeFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property setID() As String
            Get
                Return Me.setIDField
            End Get
            Set
                Me.setIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property solutionDataLink() As String
            Get
                Return Me.solutionDataLinkField
            End Get
            Set
                Me.solutionDataLinkField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing omits the attribute; each entry should be a single token without spaces, so it
        ''' survives the split on read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property coordGeomRefs() As String()
            Get
                Return Me.coordGeomRefsField
            End Get
            Set
                Me.coordGeomRefsField = value
            End Set
        End Property
    End Class

End Namespace
