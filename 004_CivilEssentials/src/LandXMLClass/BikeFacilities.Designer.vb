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
    Public Class BikeFacilities
        
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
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
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = value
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
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property width() As Double
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property widthSpecified() As Boolean
            Get
                Return Me.widthFieldSpecified
            End Get
            Set
                Me.widthFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                Me.sideofRoadFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
