' Defines three data classes that XmlSerializer maps to and from Cant, CantStation and
' SpeedStation elements in the LandXML namespace. A Cant holds its own attributes plus an Items
' array in which CantStation and SpeedStation children sit together in the order they occur, and
' the serializer picks each child's element name from the runtime type of the entry. Each optional
' value-type attribute is paired with a Boolean ...Specified flag: the serializer writes the
' attribute only when the flag is True, and sets the flag to True when it reads the attribute. No
' member validates, converts or computes anything, so all behavior comes from the serialization
' attributes.
Imports System.Xml.Serialization

Namespace LandXMLClass


    ''' <summary>
    ''' Marks Cant as an anonymous element type that can also be the root element of a document of
    ''' its own. DebuggerStepThrough makes the debugger step over these plain accessors, and
    ''' DesignerCategory code keeps designers from treating the class as a component.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Cant

        ''' <summary>
        ''' Backing store for Items, typed Object because it mixes CantStation and SpeedStation
        ''' instances; Nothing or an empty array writes no station elements.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' An array rather than a single value, so any number of Feature children can be written or
        ''' read.
        ''' </summary>
        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        ''' <summary>
        ''' A stateType value can't be Nothing, so the separate stateFieldSpecified flag is the only
        ''' record of whether the state attribute exists at all.
        ''' </summary>
        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' equilibriumConstant and appliedCantConstant each pair a Double with a Specified flag, so
        ''' a real value of 0 can be told apart from an absent attribute.
        ''' </summary>
        Private equilibriumConstantField As Double

        Private equilibriumConstantFieldSpecified As Boolean

        Private appliedCantConstantField As Double

        Private appliedCantConstantFieldSpecified As Boolean

        ''' <summary>
        ''' gauge has no Specified companion, so XmlSerializer always writes it, as gauge="0" when
        ''' never set, and a missing gauge attribute on reading also leaves 0.
        ''' </summary>
        Private gaugeField As Double

        ''' <summary>
        ''' A Nothing rotationPoint leaves the attribute out of the XML.
        ''' </summary>
        Private rotationPointField As String

        ''' <summary>
        ''' Each XmlElement attribute ties one element name to one type. On writing, a CantStation
        ''' entry becomes a CantStation element, a SpeedStation entry becomes a SpeedStation
        ''' element, and an entry of any other type makes the serializer throw. On reading, both
        ''' kinds go into this one array in document order, so a sequence such as CantStation,
        ''' SpeedStation, CantStation keeps its interleaving.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CantStation", GetType(CantStation)),
         System.Xml.Serialization.XmlElementAttribute("SpeedStation", GetType(SpeedStation))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                ' Stores the caller's array reference itself, so later changes to that array's
                ' elements show through this Cant.
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Each array entry is written as its own Feature element, after the Items elements because
        ''' members are written in declaration order.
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

        ''' <summary>
        ''' name and desc are written only when they are not Nothing.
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
        ''' The state attribute appears only when stateSpecified is True; assigning state alone,
        ''' even a nonzero member, produces no attribute.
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

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. The serializer finds it through the name
        ''' pattern state plus Specified and uses it both to decide whether to write state and to
        ''' record that state was present on reading.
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

        ''' <summary>
        ''' Example: equilibriumConstant = 1.5 with equilibriumConstantSpecified left False writes
        ''' nothing; setting the flag True makes the element carry equilibriumConstant="1.5".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property equilibriumConstant() As Double
            Get
                Return Me.equilibriumConstantField
            End Get
            Set(ByVal value As Double)
                Me.equilibriumConstantField = value
            End Set
        End Property

        ''' <summary>
        ''' After reading, this flag is True only if the attribute appeared; otherwise
        ''' equilibriumConstant keeps its default of 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property equilibriumConstantSpecified() As Boolean
            Get
                Return Me.equilibriumConstantFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.equilibriumConstantFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same pattern: the value reaches the XML only when
        ''' appliedCantConstantSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property appliedCantConstant() As Double
            Get
                Return Me.appliedCantConstantField
            End Get
            Set(ByVal value As Double)
                Me.appliedCantConstantField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property appliedCantConstantSpecified() As Boolean
            Get
                Return Me.appliedCantConstantFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.appliedCantConstantFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property gauge() As Double
            Get
                Return Me.gaugeField
            End Get
            Set(ByVal value As Double)
                Me.gaugeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property rotationPoint() As String
            Get
                Return Me.rotationPointField
            End Get
            Set(ByVal value As String)
                Me.rotationPointField = value
            End Set
        End Property
    End Class
    
    
    ''' <summary>
    ''' One station of the cant data, written as a CantStation element whose data are all
    ''' attributes; it has no child elements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CantStation
        
        ''' <summary>
        ''' station, appliedCant and curvature have no Specified flags, so every CantStation writes
        ''' them, with 0 or the enum's zero value when they were never set.
        ''' </summary>
        Private stationField As Double
        
        Private equilibriumCantField As Double
        
        Private equilibriumCantFieldSpecified As Boolean
        
        Private appliedCantField As Double
        
        Private cantDeficiencyField As Double
        
        Private cantDeficiencyFieldSpecified As Boolean
        
        Private cantExcessField As Double
        
        Private cantExcessFieldSpecified As Boolean
        
        ''' <summary>
        ''' The rate-of-change and gradient values are stored as given; nothing here relates them to
        ''' station, speed or appliedCant.
        ''' </summary>
        Private rateOfChangeOfAppliedCantOverTimeField As Double
        
        Private rateOfChangeOfAppliedCantOverTimeFieldSpecified As Boolean
        
        Private rateOfChangeOfAppliedCantOverLengthField As Double
        
        Private rateOfChangeOfAppliedCantOverLengthFieldSpecified As Boolean
        
        Private rateOfChangeOfCantDeficiencyOverTimeField As Double
        
        Private rateOfChangeOfCantDeficiencyOverTimeFieldSpecified As Boolean
        
        Private cantGradientField As Double
        
        Private cantGradientFieldSpecified As Boolean
        
        Private speedField As Double
        
        Private speedFieldSpecified As Boolean
        
        ''' <summary>
        ''' transitionType is written only when transitionTypeSpecified is True.
        ''' </summary>
        Private transitionTypeField As spiralType
        
        Private transitionTypeFieldSpecified As Boolean
        
        Private curvatureField As clockwise
        
        ''' <summary>
        ''' Without adverseSpecified, a False value could not be told apart from an absent
        ''' attribute, so the flag decides whether adverse is written.
        ''' </summary>
        Private adverseField As Boolean
        
        Private adverseFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station As Double
            Get
                Return Me.stationField
            End Get
            Set
                ' A Set block with no parameter list uses VB's implicit value parameter and
                ' behaves the same as the Set(ByVal value As Double) form used elsewhere in this
                ' file.
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property equilibriumCant() As Double
            Get
                Return Me.equilibriumCantField
            End Get
            Set(ByVal value As Double)
                Me.equilibriumCantField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property equilibriumCantSpecified As Boolean
            Get
                Return Me.equilibriumCantFieldSpecified
            End Get
            Set
                Me.equilibriumCantFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property appliedCant As Double
            Get
                Return Me.appliedCantField
            End Get
            Set
                Me.appliedCantField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cantDeficiency As Double
            Get
                Return Me.cantDeficiencyField
            End Get
            Set
                Me.cantDeficiencyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cantDeficiencySpecified As Boolean
            Get
                Return Me.cantDeficiencyFieldSpecified
            End Get
            Set
                Me.cantDeficiencyFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cantExcess As Double
            Get
                Return Me.cantExcessField
            End Get
            Set
                Me.cantExcessField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cantExcessSpecified As Boolean
            Get
                Return Me.cantExcessFieldSpecified
            End Get
            Set
                Me.cantExcessFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rateOfChangeOfAppliedCantOverTime As Double
            Get
                Return Me.rateOfChangeOfAppliedCantOverTimeField
            End Get
            Set
                Me.rateOfChangeOfAppliedCantOverTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property rateOfChangeOfAppliedCantOverTimeSpecified As Boolean
            Get
                Return Me.rateOfChangeOfAppliedCantOverTimeFieldSpecified
            End Get
            Set
                Me.rateOfChangeOfAppliedCantOverTimeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rateOfChangeOfAppliedCantOverLength As Double
            Get
                Return Me.rateOfChangeOfAppliedCantOverLengthField
            End Get
            Set
                Me.rateOfChangeOfAppliedCantOverLengthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property rateOfChangeOfAppliedCantOverLengthSpecified As Boolean
            Get
                Return Me.rateOfChangeOfAppliedCantOverLengthFieldSpecified
            End Get
            Set
                Me.rateOfChangeOfAppliedCantOverLengthFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rateOfChangeOfCantDeficiencyOverTime As Double
            Get
                Return Me.rateOfChangeOfCantDeficiencyOverTimeField
            End Get
            Set
                Me.rateOfChangeOfCantDeficiencyOverTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property rateOfChangeOfCantDeficiencyOverTimeSpecified As Boolean
            Get
                Return Me.rateOfChangeOfCantDeficiencyOverTimeFieldSpecified
            End Get
            Set
                Me.rateOfChangeOfCantDeficiencyOverTimeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cantGradient As Double
            Get
                Return Me.cantGradientField
            End Get
            Set
                Me.cantGradientField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cantGradientSpecified As Boolean
            Get
                Return Me.cantGradientFieldSpecified
            End Get
            Set
                Me.cantGradientFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' speed is optional on each CantStation, unlike SpeedStation.speed, which is always
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property speed As Double
            Get
                Return Me.speedField
            End Get
            Set
                Me.speedField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property speedSpecified As Boolean
            Get
                Return Me.speedFieldSpecified
            End Get
            Set
                Me.speedFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property transitionType() As spiralType
            Get
                Return Me.transitionTypeField
            End Get
            Set(ByVal value As spiralType)
                Me.transitionTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property transitionTypeSpecified As Boolean
            Get
                Return Me.transitionTypeFieldSpecified
            End Get
            Set
                Me.transitionTypeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property curvature As clockwise
            Get
                Return Me.curvatureField
            End Get
            Set
                Me.curvatureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property adverse As Boolean
            Get
                Return Me.adverseField
            End Get
            Set
                Me.adverseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property adverseSpecified As Boolean
            Get
                Return Me.adverseFieldSpecified
            End Get
            Set
                Me.adverseFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A two-attribute station element; for example, station 120.5 and speed 80 are written as
    ''' station="120.5" speed="80".
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class SpeedStation
        
        ''' <summary>
        ''' Neither field has a Specified flag, so a SpeedStation that was never set still writes
        ''' station="0" speed="0".
        ''' </summary>
        Private stationField As Double
        
        Private speedField As Double
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property speed() As Double
            Get
                Return Me.speedField
            End Get
            Set
                Me.speedField = value
            End Set
        End Property
    End Class
    
End Namespace
