Option Strict On
Option Explicit On
Imports System.Xml.Serialization

Namespace LandXMLClass
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Ditch
        
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staEndField As Double
        
        Private bottomWidthField As Double
        
        Private bottomShapeField As ditchBottomShape
        
        Private bottomShapeFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property bottomWidth() As Double
            Get
                Return Me.bottomWidthField
            End Get
            Set
                Me.bottomWidthField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property bottomShape() As ditchBottomShape
            Get
                Return Me.bottomShapeField
            End Get
            Set
                Me.bottomShapeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property bottomShapeSpecified() As Boolean
            Get
                Return Me.bottomShapeFieldSpecified
            End Get
            Set
                Me.bottomShapeFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
