' Holds one LandXML Parcels element for the XmlSerializer, with two arrays written as repeated
' child elements and three scalar values written as attributes. A Boolean companion flag decides
' whether the state attribute appears. Every property only stores and returns its backing field,
' with no checks.
Imports System.Xml.Serialization

Namespace LandXMLClass

    ''' <summary>
    ''' A group of parcels that mirrors Monuments. All Parcel elements are written before all
    ''' Feature elements, and state is written only while stateSpecified is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)> _
    Public Class Parcels
        ''' <summary>
        ''' A Nothing array writes no Parcel elements. A read of a group without parcels can leave
        ''' this property as Nothing.
        ''' </summary>
        Private parcelField() As Parcel

        ''' <summary>
        ''' Each item becomes one Feature child element placed directly under Parcels, with no
        ''' wrapping element, because the property uses XmlElementAttribute.
        ''' </summary>
        Private featureField() As Feature

        Private descField As String

        Private nameField As String

        Private stateField As stateType

        ''' <summary>
        ''' On read, the serializer sets this flag to True only when the state attribute is present,
        ''' so False after reading means stateField keeps its default.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("Parcel")> _
        Public Property Parcel() As Parcel()
            Get
                Return Me.parcelField
            End Get
            Set(ByVal value As Parcel())
                ' Keeps the caller's array reference, so later changes to that array appear in the
                ' next serialized output.
                Me.parcelField = value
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
                ' Nothing leaves the desc attribute out of the written element.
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
                ' Setting a state leaves stateSpecified unchanged, so a caller must set both or
                ' the value is not written.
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

End Namespace
