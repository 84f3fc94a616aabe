' Maps LandXML 1.2 unit settings and drainage structure elements onto .NET objects that
' XmlSerializer reads and writes. Metric carries unit choices as attributes. Four of them have a
' declared default, and the constructor assigns the same default so that new objects and files
' that omit those attributes agree. Struct holds one shape object, whose element name is chosen
' through a separate selector property, plus Invert entries, an optional StructFlow and Center,
' Features and attributes. CircStruct, Connection, InletStruct, OutletStruct and RectStruct are
' the shapes Struct accepts, and Invert and StructFlow carry further attributes for a structure.
' No member computes anything: the serializer moves values through the properties, and Specified
' flags and defaults decide which attributes are written.
Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace LandXMLClass

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Partial Public Class Metric

        ''' <summary>
        ''' areaUnit, linearUnit, volumeUnit, temperatureUnit and pressureUnit have neither a
        ''' Specified flag nor a default, so each is always written as the XML name of its enum
        ''' value.
        ''' </summary>
        Private areaUnitField As metArea

        Private linearUnitField As metLinear

        Private volumeUnitField As metVolume

        Private temperatureUnitField As metTemperature

        Private pressureUnitField As metPressure

        ''' <summary>
        ''' diameterUnit is optional. It appears only while diameterUnitFieldSpecified is True, and
        ''' the width, height, velocity and flow units below use the same pairing.
        ''' </summary>
        Private diameterUnitField As metDiameter

        Private diameterUnitFieldSpecified As Boolean

        Private widthUnitField As metWidth

        Private widthUnitFieldSpecified As Boolean

        Private heightUnitField As metHeight

        Private heightUnitFieldSpecified As Boolean

        Private velocityUnitField As metVelocity

        Private velocityUnitFieldSpecified As Boolean

        Private flowUnitField As metFlow

        Private flowUnitFieldSpecified As Boolean

        ''' <summary>
        ''' The last four units use DefaultValue attributes instead of Specified flags. The
        ''' constructor gives their fields the same values.
        ''' </summary>
        Private angularUnitField As angularType

        Private directionUnitField As angularType

        Private latLongAngularUnitField As latLongAngularType

        Private elevationUnitField As elevationType

        ''' <summary>
        ''' Always present in the output, even on a Metric nobody has configured.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property areaUnit() As metArea
            Get
                Return Me.areaUnitField
            End Get
            Set(ByVal value As metArea)
                Me.areaUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property linearUnit() As metLinear
            Get
                Return Me.linearUnitField
            End Get
            Set(ByVal value As metLinear)
                Me.linearUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property volumeUnit() As metVolume
            Get
                Return Me.volumeUnitField
            End Get
            Set(ByVal value As metVolume)
                Me.volumeUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property temperatureUnit() As metTemperature
            Get
                Return Me.temperatureUnitField
            End Get
            Set(ByVal value As metTemperature)
                Me.temperatureUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property pressureUnit() As metPressure
            Get
                Return Me.pressureUnitField
            End Get
            Set(ByVal value As metPressure)
                Me.pressureUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while diameterUnitSpecified is True. A Metric read without the attribute
        ''' keeps the enum's zero value here and the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property diameterUnit() As metDiameter
            Get
                Return Me.diameterUnitField
            End Get
            Set(ByVal value As metDiameter)
                Me.diameterUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer reads this flag before writing diameterUnit and sets it when it reads the
        ''' attribute. XmlIgnore keeps the flag out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property diameterUnitSpecified() As Boolean
            Get
                Return Me.diameterUnitFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.diameterUnitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Needs widthUnitSpecified set True to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property widthUnit() As metWidth
            Get
                Return Me.widthUnitField
            End Get
            Set(ByVal value As metWidth)
                Me.widthUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property widthUnitSpecified() As Boolean
            Get
                Return Me.widthUnitFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.widthUnitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Needs heightUnitSpecified set True to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property heightUnit() As metHeight
            Get
                Return Me.heightUnitField
            End Get
            Set(ByVal value As metHeight)
                Me.heightUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property heightUnitSpecified() As Boolean
            Get
                Return Me.heightUnitFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.heightUnitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Needs velocityUnitSpecified set True to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property velocityUnit() As metVelocity
            Get
                Return Me.velocityUnitField
            End Get
            Set(ByVal value As metVelocity)
                Me.velocityUnitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property velocityUnitSpecified() As Boolean
            Get
                Return Me.velocityUnitFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.velocityUnitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Needs flowUnitSpecified set True to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property flowUnit() As metFlow
            Get
                Return Me.flowUnitField
            End Get
            Set(ByVal value As metFlow)
                Me.flowUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' Left False on a new Metric, so flowUnit is omitted until a caller sets both the value
        ''' and this flag.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property flowUnitSpecified() As Boolean
            Get
                Return Me.flowUnitFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.flowUnitFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue makes XmlSerializer omit the attribute while the value equals radians, so a
        ''' Metric left at its defaults writes no angularUnit. When reading a file without the
        ''' attribute, the value stays at the radians the constructor assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
        System.ComponentModel.DefaultValueAttribute(angularType.radians)> _
        Public Property angularUnit() As angularType
            Get
                Return Me.angularUnitField
            End Get
            Set(ByVal value As angularType)
                Me.angularUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of angularUnit: changing one leaves the other at radians. It is written only
        ''' when it differs from radians.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
        System.ComponentModel.DefaultValueAttribute(angularType.radians)> _
        Public Property directionUnit() As angularType
            Get
                Return Me.directionUnitField
            End Get
            Set(ByVal value As angularType)
                Me.directionUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' Omitted on write while the value is decimaldegrees. Any other value is written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
        System.ComponentModel.DefaultValueAttribute(latLongAngularType.decimaldegrees)> _
        Public Property latLongAngularUnit() As latLongAngularType
            Get
                Return Me.latLongAngularUnitField
            End Get
            Set(ByVal value As latLongAngularType)
                Me.latLongAngularUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' Omitted on write while the value is meter. Any other elevation unit is written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
        System.ComponentModel.DefaultValueAttribute(elevationType.meter)> _
        Public Property elevationUnit() As elevationType
            Get
                Return Me.elevationUnitField
            End Get
            Set(ByVal value As elevationType)
                Me.elevationUnitField = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue only decides whether the serializer writes a value; it assigns nothing.
        ''' Without these assignments, the four fields would start at their enum's zero value, and
        ''' reading a file that omits the attribute would leave that zero value instead of the
        ''' declared default.
        ''' </summary>
        Sub New()
            MyBase.New()
            ' Each value set here must match the DefaultValue on its property. If they differ, an
            ' untouched object writes the attribute anyway, and a file that omitted it reads back
            ' a value other than the declared default.
            Me.angularUnitField = angularType.radians
            Me.directionUnitField = angularType.radians
            Me.latLongAngularUnitField = latLongAngularType.decimaldegrees
            Me.elevationUnitField = elevationType.meter
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Partial Public Class Struct

        ''' <summary>
        ''' The Center property has no XML attribute, so it is written as a Center child element.
        ''' The property has no access modifier, which in a class makes it Public and therefore
        ''' visible to the serializer.
        ''' </summary>
        Private centerField As PointType

        ''' <summary>
        ''' Holds at most one shape object. Its runtime type has to agree with itemElementNameField.
        ''' </summary>
        Private itemField As Object

        ''' <summary>
        ''' Tells the serializer which element name belongs to itemField. It is kept out of the XML
        ''' itself.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType1

        ''' <summary>
        ''' Entries map in order to repeated Invert elements directly under the structure.
        ''' </summary>
        Private invertField() As Invert

        Private structFlowField As StructFlow

        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        Private elevRimField As Double

        Private elevRimFieldSpecified As Boolean

        Private elevSumpField As Double

        Private elevSumpFieldSpecified As Boolean

        Private oIDField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean


        Property Center() As PointType
            Get
                Return Me.centerField
            End Get
            Set(ByVal value As PointType)
                Me.centerField = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike Pipe.Item, this choice is driven by XmlChoiceIdentifier: the serializer reads
        ''' ItemElementName to decide which element to write, and sets ItemElementName when reading.
        ''' Assigning a RectStruct here while ItemElementName still names another element makes
        ''' XmlSerializer throw when writing, so the two have to be assigned together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CircStruct", GetType(CircStruct)), _
         System.Xml.Serialization.XmlElementAttribute("Connection", GetType(Connection)), _
         System.Xml.Serialization.XmlElementAttribute("InletStruct", GetType(InletStruct)), _
         System.Xml.Serialization.XmlElementAttribute("OutletStruct", GetType(OutletStruct)), _
         System.Xml.Serialization.XmlElementAttribute("RectStruct", GetType(RectStruct)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the selector out of the XML. Its only job is to steer how Item is
        ''' written and to report which element was read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType1
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType1)
                Me.itemElementNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Each entry becomes a separate Invert element with no wrapper. A Nothing array writes no
        ''' Invert elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Invert")> _
        Public Property Invert() As Invert()
            Get
                Return Me.invertField
            End Get
            Set(ByVal value As Invert())
                Me.invertField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a StructFlow child element when set. It is omitted when Nothing.
        ''' </summary>
        Public Property StructFlow() As StructFlow
            Get
                Return Me.structFlowField
            End Get
            Set(ByVal value As StructFlow)
                Me.structFlowField = value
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
        ''' Plain string attribute, omitted when Nothing. Invert.refPipe and the Pipe references are
        ''' strings too, so nothing here enforces that names are unique or that references resolve.
        ''' </summary>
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

        ''' <summary>
        ''' Example: elevRim = 102.5 with elevRimSpecified False leaves the attribute out entirely,
        ''' and reading that output back gives 0 with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property elevRim() As Double
            Get
                Return Me.elevRimField
            End Get
            Set(ByVal value As Double)
                Me.elevRimField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set True for elevRim to be written. The serializer sets it when it reads the
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property elevRimSpecified() As Boolean
            Get
                Return Me.elevRimFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.elevRimFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as elevRim, controlled by elevSumpSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property elevSump() As Double
            Get
                Return Me.elevSumpField
            End Get
            Set(ByVal value As Double)
                Me.elevSumpField = value
            End Set
        End Property

        ''' <summary>
        ''' Left False on a new Struct, so elevSump is omitted until this flag is set.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property elevSumpSpecified() As Boolean
            Get
                Return Me.elevSumpFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.elevSumpFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' String attribute, omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set(ByVal value As String)
                Me.oIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Enum attribute written only while stateSpecified is True. Otherwise the field's default
        ''' enum value would always be emitted.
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

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class CircStruct

        ''' <summary>
        ''' CircStruct is one of the shapes Struct.Item accepts. It is written as a CircStruct
        ''' element when ItemElementName selects it.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' diameter has no Specified flag, so it is always written, as 0 if never assigned.
        ''' </summary>
        Private diameterField As Double

        Private descField As String

        ''' <summary>
        ''' Free string attribute. No allowed values are checked here, and it is omitted when
        ''' Nothing.
        ''' </summary>
        Private inletCaseField As String

        ''' <summary>
        ''' lossCoeff and thickness are optional. Each is written only while its Specified flag is
        ''' True.
        ''' </summary>
        Private lossCoeffField As Double

        Private lossCoeffFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        Private thicknessFieldSpecified As Boolean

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
        Public Property diameter() As Double
            Get
                Return Me.diameterField
            End Get
            Set(ByVal value As Double)
                Me.diameterField = value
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
        Public Property inletCase() As String
            Get
                Return Me.inletCaseField
            End Get
            Set(ByVal value As String)
                Me.inletCaseField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property lossCoeff() As Double
            Get
                Return Me.lossCoeffField
            End Get
            Set(ByVal value As Double)
                Me.lossCoeffField = value
            End Set
        End Property

        ''' <summary>
        ''' Set by the serializer when lossCoeff was present in the input. It must be set by callers
        ''' before writing a lossCoeff.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property lossCoeffSpecified() As Boolean
            Get
                Return Me.lossCoeffFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lossCoeffFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set(ByVal value As String)
                Me.materialField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set(ByVal value As Double)
                Me.thicknessField = value
            End Set
        End Property

        ''' <summary>
        ''' Controls whether thickness appears in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.thicknessFieldSpecified = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class Connection

        ''' <summary>
        ''' Connection carries only Feature children. Placed in Struct.Item with the matching
        ''' ItemElementName, it writes a Connection element with no attributes.
        ''' </summary>
        Private featureField() As Feature

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class InletStruct

        ''' <summary>
        ''' Like Connection, InletStruct holds only Feature children. Its meaning in the output
        ''' comes from the element name chosen through Struct.ItemElementName.
        ''' </summary>
        Private featureField() As Feature

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class OutletStruct

        ''' <summary>
        ''' OutletStruct likewise holds only Feature children and writes no attributes.
        ''' </summary>
        Private featureField() As Feature

        <System.Xml.Serialization.XmlElementAttribute("Feature")> _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class RectStruct

        ''' <summary>
        ''' RectStruct is another shape Struct.Item accepts.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' length and width have no Specified flag and are always written. Only lengthDir,
        ''' lossCoeff and thickness are optional.
        ''' </summary>
        Private lengthField As Double

        Private lengthDirField As Double

        Private lengthDirFieldSpecified As Boolean

        Private widthField As Double

        Private descField As String

        Private inletCaseField As String

        Private lossCoeffField As Double

        Private lossCoeffFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        Private thicknessFieldSpecified As Boolean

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
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while lengthDirSpecified is True. Reading a RectStruct without the
        ''' attribute gives 0 with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property lengthDir() As Double
            Get
                Return Me.lengthDirField
            End Get
            Set(ByVal value As Double)
                Me.lengthDirField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. Its only role is to decide whether lengthDir
        ''' appears.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property lengthDirSpecified() As Boolean
            Get
                Return Me.lengthDirFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lengthDirFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, including 0 on a RectStruct whose width was never set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property width() As Double
            Get
                Return Me.widthField
            End Get
            Set(ByVal value As Double)
                Me.widthField = value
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
        Public Property inletCase() As String
            Get
                Return Me.inletCaseField
            End Get
            Set(ByVal value As String)
                Me.inletCaseField = value
            End Set
        End Property

        ''' <summary>
        ''' Optional, paired with lossCoeffSpecified as in CircStruct.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property lossCoeff() As Double
            Get
                Return Me.lossCoeffField
            End Get
            Set(ByVal value As Double)
                Me.lossCoeffField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property lossCoeffSpecified() As Boolean
            Get
                Return Me.lossCoeffFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lossCoeffFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set(ByVal value As String)
                Me.materialField = value
            End Set
        End Property

        ''' <summary>
        ''' Optional, paired with thicknessSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set(ByVal value As Double)
                Me.thicknessField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.thicknessFieldSpecified = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class Invert

        ''' <summary>
        ''' Invert has no Specified flags, so elev and flowDir are always written. A new Invert
        ''' writes elev="0" and whatever flowDir holds.
        ''' </summary>
        Private descField As String

        Private elevField As Double

        Private flowDirField As inOut

        ''' <summary>
        ''' Plain string reference. It is not checked against the names of any Pipe.
        ''' </summary>
        Private refPipeField As String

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
        Public Property elev() As Double
            Get
                Return Me.elevField
            End Get
            Set(ByVal value As Double)
                Me.elevField = value
            End Set
        End Property

        ''' <summary>
        ''' flowDir is an enum attribute with no default and no flag, so the current value is
        ''' written every time.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property flowDir() As inOut
            Get
                Return Me.flowDirField
            End Get
            Set(ByVal value As inOut)
                Me.flowDirField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property refPipe() As String
            Get
                Return Me.refPipeField
            End Get
            Set(ByVal value As String)
                Me.refPipeField = value
            End Set
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class StructFlow

        ''' <summary>
        ''' StructFlow writes lossIn and lossOut unconditionally. Every other numeric attribute is
        ''' optional and needs its own Specified flag.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' With no Specified flag, lossIn and lossOut appear as 0 when never assigned.
        ''' </summary>
        Private lossInField As Double

        Private lossOutField As Double

        Private descField As String

        Private hglInField As Double

        Private hglInFieldSpecified As Boolean

        Private hglOutField As Double

        Private hglOutFieldSpecified As Boolean

        Private localDepressionField As Double

        Private localDepressionFieldSpecified As Boolean

        Private slopeSurfField As Double

        Private slopeSurfFieldSpecified As Boolean

        Private slopeGutterField As Double

        Private slopeGutterFieldSpecified As Boolean

        Private widthGutterField As Double

        Private widthGutterFieldSpecified As Boolean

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
        ''' Always written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property lossIn() As Double
            Get
                Return Me.lossInField
            End Get
            Set(ByVal value As Double)
                Me.lossInField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property lossOut() As Double
            Get
                Return Me.lossOutField
            End Get
            Set(ByVal value As Double)
                Me.lossOutField = value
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

        ''' <summary>
        ''' Written only while hglInSpecified is True. Reading a StructFlow without the attribute
        ''' gives 0 with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property hglIn() As Double
            Get
                Return Me.hglInField
            End Get
            Set(ByVal value As Double)
                Me.hglInField = value
            End Set
        End Property

        ''' <summary>
        ''' Set by the serializer when hglIn was present. Callers must set it before writing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property hglInSpecified() As Boolean
            Get
                Return Me.hglInFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.hglInFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as hglIn, controlled by hglOutSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property hglOut() As Double
            Get
                Return Me.hglOutField
            End Get
            Set(ByVal value As Double)
                Me.hglOutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property hglOutSpecified() As Boolean
            Get
                Return Me.hglOutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.hglOutFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while localDepressionSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property localDepression() As Double
            Get
                Return Me.localDepressionField
            End Get
            Set(ByVal value As Double)
                Me.localDepressionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property localDepressionSpecified() As Boolean
            Get
                Return Me.localDepressionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.localDepressionFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while slopeSurfSpecified is True. For example, 0.015 with the flag False is
        ''' dropped from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property slopeSurf() As Double
            Get
                Return Me.slopeSurfField
            End Get
            Set(ByVal value As Double)
                Me.slopeSurfField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property slopeSurfSpecified() As Boolean
            Get
                Return Me.slopeSurfFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.slopeSurfFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while slopeGutterSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property slopeGutter() As Double
            Get
                Return Me.slopeGutterField
            End Get
            Set(ByVal value As Double)
                Me.slopeGutterField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property slopeGutterSpecified() As Boolean
            Get
                Return Me.slopeGutterFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.slopeGutterFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while widthGutterSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property widthGutter() As Double
            Get
                Return Me.widthGutterField
            End Get
            Set(ByVal value As Double)
                Me.widthGutterField = value
            End Set
        End Property

        ''' <summary>
        ''' Left False on a new StructFlow, so widthGutter stays out of the XML until a caller sets
        ''' both the value and this flag.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property widthGutterSpecified() As Boolean
            Get
                Return Me.widthGutterFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.widthGutterFieldSpecified = value
            End Set
        End Property

    End Class

End Namespace
