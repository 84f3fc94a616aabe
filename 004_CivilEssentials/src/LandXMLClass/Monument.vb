' Maps the LandXML 1.2 Monuments and Monument elements onto plain classes that
' System.Xml.Serialization.XmlSerializer reads and writes, with no logic beyond properties backed
' by private fields. A Monuments object holds repeated Monument and Feature child elements plus
' desc, name and state attributes, and each Monument carries attributes only, most of them
' strings. Each optional enum attribute is paired with a Boolean ...Specified property that the
' serializer checks before writing the attribute and sets to True when it reads one. A caller who
' assigns such an enum without also setting its flag loses the value on output.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' The XmlRoot and XmlType attributes put this class in the LandXML 1.2 namespace and let it be
    ''' serialized as a document root on its own. IsNullable False means a Nothing root is not
    ''' written with xsi:nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class Monuments
        ''' <summary>
        ''' Both arrays start as Nothing and no member creates them, so code that reads a Monuments
        ''' object must handle Nothing as well as an empty array.
        ''' </summary>
        Private monumentField() As Monument

        Private featureField() As Feature

        Private descField As String

        Private nameField As String

        ''' <summary>
        ''' Unlike Monument.state, which is a plain String, this is an enum, so an attribute text
        ''' that matches no stateType member makes deserialization fail.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Paired with stateField: when False the state attribute is omitted on write even if
        ''' stateField holds a value, and a document without the attribute leaves it False and
        ''' stateField at the enum's zero value.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' XmlElement on an array with no wrapper attribute writes each entry as a sibling
        ''' &lt;Monument&gt; element directly under &lt;Monuments&gt;, with no enclosing list
        ''' element, and reading collects consecutive such elements back into the array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Monument")> _
        Public Property Monument() As Monument()
            Get
                Return Me.monumentField
            End Get
            Set(ByVal value As Monument())
                Me.monumentField = value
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
        ''' XmlIgnore keeps this flag out of the XML. The serializer uses it only through the name
        ''' convention: state plus Specified.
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
    ''' Each monument is described entirely by XML attributes and has no child elements. pntRef,
    ''' featureRef, oID and reference are free strings that nothing here resolves or checks against
    ''' other objects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class Monument

        Private nameField As String

        Private pntRefField As String

        Private featureRefField As String

        Private descField As String

        ''' <summary>
        ''' A String, not the stateType enum used by Monuments, so any text round-trips unchanged
        ''' and without validation.
        ''' </summary>
        Private stateField As String

        Private typeField As String

        Private conditionField As String

        ''' <summary>
        ''' category, beacon and beaconProtection are the only value-type attributes in this class,
        ''' and each has its own Specified flag. String attributes need no flag because a Nothing
        ''' string is simply not written.
        ''' </summary>
        Private categoryField As monumentCategory

        Private categoryFieldSpecified As Boolean

        Private beaconField As beaconType

        Private beaconFieldSpecified As Boolean

        Private beaconProtectionField As beaconProtectionType

        Private beaconProtectionFieldSpecified As Boolean

        Private oIDField As String

        Private referenceField As String

        Private originSurveyField As String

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
        Public Property pntRef() As String
            Get
                Return Me.pntRefField
            End Get
            Set(ByVal value As String)
                Me.pntRefField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property featureRef() As String
            Get
                Return Me.featureRefField
            End Get
            Set(ByVal value As String)
                Me.featureRefField = value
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
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As String)
                Me.typeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property condition() As String
            Get
                Return Me.conditionField
            End Get
            Set(ByVal value As String)
                Me.conditionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property category() As monumentCategory
            Get
                Return Me.categoryField
            End Get
            Set(ByVal value As monumentCategory)
                Me.categoryField = value
            End Set
        End Property

        ''' <summary>
        ''' Example: category set to a valid member while categorySpecified stays False gives a
        ''' &lt;Monument&gt; with no category attribute, and reading that element back yields the
        ''' zero value of monumentCategory with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property categorySpecified() As Boolean
            Get
                Return Me.categoryFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.categoryFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property beacon() As beaconType
            Get
                Return Me.beaconField
            End Get
            Set(ByVal value As beaconType)
                Me.beaconField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property beaconSpecified() As Boolean
            Get
                Return Me.beaconFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.beaconFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property beaconProtection() As beaconProtectionType
            Get
                Return Me.beaconProtectionField
            End Get
            Set(ByVal value As beaconProtectionType)
                Me.beaconProtectionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property beaconProtectionSpecified() As Boolean
            Get
                Return Me.beaconProtectionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.beaconProtectionFieldSpecified = value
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

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property reference() As String
            Get
                Return Me.referenceField
            End Get
            Set(ByVal value As String)
                Me.referenceField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property originSurvey() As String
            Get
                Return Me.originSurveyField
            End Get
            Set(ByVal value As String)
                Me.originSurveyField = value
            End Set
        End Property
    End Class

End Namespace
