' Maps the pipe part of a LandXML 1.2 document onto .NET objects that XmlSerializer reads and
' writes. Pipes holds an optional Units element plus repeated Pipe and Feature elements. Each Pipe
' holds one cross-section object, an optional PipeFlow and Center, its own Features and a set of
' attributes. Channel is one of the cross-section shapes a Pipe accepts. Nothing here computes
' anything: the private fields only hold what the serializer puts in or takes out through the
' public properties. Each optional numeric or enum attribute is paired with a Specified flag that
' decides whether it appears in the XML.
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
    Partial Public Class Pipes

        ''' <summary>
        ''' The Units property carries no XML attribute, so the serializer writes it as a child
        ''' element named Units. When it is Nothing, no element is written.
        ''' </summary>
        Private unitsField As Units

        ''' <summary>
        ''' The array order is the order of the Pipe elements in the document, both when reading and
        ''' when writing.
        ''' </summary>
        Private pipeField() As Pipe

        Private featureField() As Feature

        Public Property Units() As Units
            Get
                Return Me.unitsField
            End Get
            Set(ByVal value As Units)
                Me.unitsField = value
            End Set
        End Property

        ''' <summary>
        ''' A named XmlElement on an array writes each entry as its own Pipe element directly under
        ''' Pipes, with no wrapping container element. A Nothing array writes no Pipe elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Pipe")> _
        Public Property Pipe() As Pipe()
            Get
                Return Me.pipeField
            End Get
            Set(ByVal value As Pipe())
                Me.pipeField = value
            End Set
        End Property

        ''' <summary>
        ''' Feature entries are flattened the same way, as sibling Feature elements with no wrapper.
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

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class Pipe

        ''' <summary>
        ''' Holds at most one cross-section object. Its runtime type has to be one of the five types
        ''' listed on the Item property, or writing fails.
        ''' </summary>
        Private itemField As Object

        Private pipeFlowField As PipeFlow

        Private centerField As PointType

        Private featureField() As Feature

        Private nameField As String

        Private refEndField As String

        Private refStartField As String

        Private descField As String

        ''' <summary>
        ''' The value is only meaningful together with lengthFieldSpecified. A pipe read without a
        ''' length attribute ends up with 0 here and the flag False, so 0 alone does not mean the
        ''' attribute was absent.
        ''' </summary>
        Private lengthField As Double

        Private lengthFieldSpecified As Boolean

        Private oIDField As String

        Private slopeField As Double

        Private slopeFieldSpecified As Boolean

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' The serializer picks the element name from the runtime type of Item: a CircPipe instance
        ''' is written as a CircPipe element, and reading a CircPipe element creates a CircPipe.
        ''' Because the property is typed Object, any other type can be assigned without a compile
        ''' error, but XmlSerializer throws InvalidOperationException when it tries to write it.
        ''' Nothing writes no cross-section element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Channel", GetType(Channel)), _
         System.Xml.Serialization.XmlElementAttribute("CircPipe", GetType(CircPipe)), _
         System.Xml.Serialization.XmlElementAttribute("EggPipe", GetType(EggPipe)), _
         System.Xml.Serialization.XmlElementAttribute("ElliPipe", GetType(ElliPipe)), _
         System.Xml.Serialization.XmlElementAttribute("RectPipe", GetType(RectPipe))> _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a PipeFlow child element when set. It is left out when Nothing.
        ''' </summary>
        Public Property PipeFlow() As PipeFlow
            Get
                Return Me.pipeFlowField
            End Get
            Set(ByVal value As PipeFlow)
                Me.pipeFlowField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a child element named Center because the property has no XML attribute.
        ''' </summary>
        Public Property Center() As PointType
            Get
                Return Me.centerField
            End Get
            Set(ByVal value As PointType)
                Me.centerField = value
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
        ''' String attributes have no Specified flag. Nothing leaves the attribute out, while an
        ''' empty string writes it with an empty value.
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

        ''' <summary>
        ''' refEnd and refStart are plain strings. Nothing here checks that they match the name of
        ''' any other element in the document.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property refEnd() As String
            Get
                Return Me.refEndField
            End Get
            Set(ByVal value As String)
                Me.refEndField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property refStart() As String
            Get
                Return Me.refStartField
            End Get
            Set(ByVal value As String)
                Me.refStartField = value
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
        ''' Example: with length = 12.5, the attribute is written as length="12.5" only if
        ''' lengthSpecified is True. Numbers are written in culture-invariant form.
        ''' </summary>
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
        ''' XmlSerializer recognises the pattern of a member name followed by Specified. When
        ''' writing, it consults this flag. When reading, it sets the flag True if the attribute was
        ''' present. XmlIgnore keeps the flag itself out of the XML. Setting length without also
        ''' setting this flag to True drops the value on write.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property lengthSpecified() As Boolean
            Get
                Return Me.lengthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lengthFieldSpecified = value
            End Set
        End Property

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
        ''' Same pairing as length. For example, slope = 0.02 with slopeSpecified False leaves the
        ''' slope attribute out entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property slope() As Double
            Get
                Return Me.slopeField
            End Get
            Set(ByVal value As Double)
                Me.slopeField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set True alongside any slope value that should reach the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property slopeSpecified() As Boolean
            Get
                Return Me.slopeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.slopeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' state is an enum. Without its flag, whatever value the field holds would always be
        ''' written, even when never assigned.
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
        ''' Set True by the serializer only when a state attribute was present in the input.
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
        System.SerializableAttribute(), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.DesignerCategoryAttribute("code"), _
        System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
        System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
        Partial Public Class Channel

        ''' <summary>
        ''' Channel is one of the cross-section types Pipe.Item accepts. When held in Item, it is
        ''' written as a Channel element inside its Pipe, with its own Feature children and
        ''' attributes.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' height, widthTop and widthBottom have no Specified flag. They are always written, as 0
        ''' if never assigned.
        ''' </summary>
        Private heightField As Double

        Private widthTopField As Double

        Private widthBottomField As Double

        Private descField As String

        ''' <summary>
        ''' hazenWilliams, mannings and thickness are optional and each is paired with its own
        ''' Specified flag, like the optional attributes of Pipe.
        ''' </summary>
        Private hazenWilliamsField As Double

        Private hazenWilliamsFieldSpecified As Boolean

        Private manningsField As Double

        Private manningsFieldSpecified As Boolean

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
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set(ByVal value As Double)
                Me.heightField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property widthTop() As Double
            Get
                Return Me.widthTopField
            End Get
            Set(ByVal value As Double)
                Me.widthTopField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property widthBottom() As Double
            Get
                Return Me.widthBottomField
            End Get
            Set(ByVal value As Double)
                Me.widthBottomField = value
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
        ''' Written only while hazenWilliamsSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property hazenWilliams() As Double
            Get
                Return Me.hazenWilliamsField
            End Get
            Set(ByVal value As Double)
                Me.hazenWilliamsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property hazenWilliamsSpecified() As Boolean
            Get
                Return Me.hazenWilliamsFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.hazenWilliamsFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written only while manningsSpecified is True. A Channel read without this attribute
        ''' keeps 0 here and the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property mannings() As Double
            Get
                Return Me.manningsField
            End Get
            Set(ByVal value As Double)
                Me.manningsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property manningsSpecified() As Boolean
            Get
                Return Me.manningsFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.manningsFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Material is a free string. It is omitted when Nothing and not checked against any list.
        ''' </summary>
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
        ''' Controls whether thickness appears in the XML. Reading sets it True only when the
        ''' attribute was present.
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

End Namespace
