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
    Public Class RoadSign
        
        Private itemsField() As Feature
        
        Private mUTCDCodeField As String
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private offsetField As Double
        
        Private offsetFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        Private typeField As roadSignType
        
        Private typeFieldSpecified As Boolean
        
        Private mountHeightField As Double
        
        Private mountHeightFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private heightField As Double
        
        Private heightFieldSpecified As Boolean
        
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
        Public Property MUTCDCode() As String
            Get
                Return Me.mUTCDCodeField
            End Get
            Set
                Me.mUTCDCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property offset() As Double
            Get
                Return Me.offsetField
            End Get
            Set
                Me.offsetField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property offsetSpecified() As Boolean
            Get
                Return Me.offsetFieldSpecified
            End Get
            Set
                Me.offsetFieldSpecified = value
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As roadSignType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property mountHeight() As Double
            Get
                Return Me.mountHeightField
            End Get
            Set
                Me.mountHeightField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property mountHeightSpecified() As Boolean
            Get
                Return Me.mountHeightFieldSpecified
            End Get
            Set
                Me.mountHeightFieldSpecified = value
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
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property heightSpecified() As Boolean
            Get
                Return Me.heightFieldSpecified
            End Get
            Set
                Me.heightFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
