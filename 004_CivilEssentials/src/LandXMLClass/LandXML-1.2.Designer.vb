Option Strict Off
Option Explicit On

Namespace LandXMLClass
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Timing
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private legNumberField As Integer
        
        Private legNumberFieldSpecified As Boolean
        
        Private protectedTurnPercentField As Double
        
        Private protectedTurnPercentFieldSpecified As Boolean
        
        Private unprotectedTurnPercentField As Double
        
        Private unprotectedTurnPercentFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property legNumber() As Integer
            Get
                Return Me.legNumberField
            End Get
            Set
                Me.legNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property legNumberSpecified() As Boolean
            Get
                Return Me.legNumberFieldSpecified
            End Get
            Set
                Me.legNumberFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property protectedTurnPercent() As Double
            Get
                Return Me.protectedTurnPercentField
            End Get
            Set
                Me.protectedTurnPercentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property protectedTurnPercentSpecified() As Boolean
            Get
                Return Me.protectedTurnPercentFieldSpecified
            End Get
            Set
                Me.protectedTurnPercentFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property unprotectedTurnPercent() As Double
            Get
                Return Me.unprotectedTurnPercentField
            End Get
            Set
                Me.unprotectedTurnPercentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property unprotectedTurnPercentSpecified() As Boolean
            Get
                Return Me.unprotectedTurnPercentFieldSpecified
            End Get
            Set
                Me.unprotectedTurnPercentFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class TrafficControl
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private signalPeriodField As Double
        
        Private signalPeriodFieldSpecified As Boolean
        
        Private controlPositionField As trafficControlPosition
        
        Private controlPositionFieldSpecified As Boolean
        
        Private controlTypeField As trafficControlType
        
        Private controlTypeFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property signalPeriod() As Double
            Get
                Return Me.signalPeriodField
            End Get
            Set
                Me.signalPeriodField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property signalPeriodSpecified() As Boolean
            Get
                Return Me.signalPeriodFieldSpecified
            End Get
            Set
                Me.signalPeriodFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property controlPosition() As trafficControlPosition
            Get
                Return Me.controlPositionField
            End Get
            Set
                Me.controlPositionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property controlPositionSpecified() As Boolean
            Get
                Return Me.controlPositionFieldSpecified
            End Get
            Set
                Me.controlPositionFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property controlType() As trafficControlType
            Get
                Return Me.controlTypeField
            End Get
            Set
                Me.controlTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property controlTypeSpecified() As Boolean
            Get
                Return Me.controlTypeFieldSpecified
            End Get
            Set
                Me.controlTypeFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class TurnRestriction
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private legNumberField As Integer
        
        Private legNumberFieldSpecified As Boolean
        
        Private typeField As trafficTurnRestriction
        
        Private typeFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property legNumber() As Integer
            Get
                Return Me.legNumberField
            End Get
            Set
                Me.legNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property legNumberSpecified() As Boolean
            Get
                Return Me.legNumberFieldSpecified
            End Get
            Set
                Me.legNumberFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As trafficTurnRestriction
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class TurnSpeed
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private legNumberField As Integer
        
        Private legNumberFieldSpecified As Boolean
        
        Private speedField As Double
        
        Private speedFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property legNumber() As Integer
            Get
                Return Me.legNumberField
            End Get
            Set
                Me.legNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property legNumberSpecified() As Boolean
            Get
                Return Me.legNumberFieldSpecified
            End Get
            Set
                Me.legNumberFieldSpecified = value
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
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property speedSpecified() As Boolean
            Get
                Return Me.speedFieldSpecified
            End Get
            Set
                Me.speedFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Volume
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private legNumberField As Integer
        
        Private legNumberFieldSpecified As Boolean
        
        Private turnPercentField As Double
        
        Private turnPercentFieldSpecified As Boolean
        
        Private percentTrucksField As Double
        
        Private percentTrucksFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property legNumber() As Integer
            Get
                Return Me.legNumberField
            End Get
            Set
                Me.legNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property legNumberSpecified() As Boolean
            Get
                Return Me.legNumberFieldSpecified
            End Get
            Set
                Me.legNumberFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property turnPercent() As Double
            Get
                Return Me.turnPercentField
            End Get
            Set
                Me.turnPercentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property turnPercentSpecified() As Boolean
            Get
                Return Me.turnPercentFieldSpecified
            End Get
            Set
                Me.turnPercentFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property percentTrucks() As Double
            Get
                Return Me.percentTrucksField
            End Get
            Set
                Me.percentTrucksField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property percentTrucksSpecified() As Boolean
            Get
                Return Me.percentTrucksFieldSpecified
            End Get
            Set
                Me.percentTrucksFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Roadway
        
        Private itemsField() As Object
        
        Private itemsElementNameField() As ItemsChoiceType3
        
        Private nameField As String
        
        Private alignmentRefsField() As String
        
        Private surfaceRefsField() As String
        
        Private gradeModelRefsField() As String
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private descField As String
        
        Private roadTerrainField As roadTerrainType
        
        Private roadTerrainFieldSpecified As Boolean
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("BridgeElement", GetType(BridgeElement)),  _
         System.Xml.Serialization.XmlElementAttribute("Classification", GetType(Classification)),  _
         System.Xml.Serialization.XmlElementAttribute("CrashData", GetType(CrashData)),  _
         System.Xml.Serialization.XmlElementAttribute("DecisionSightDistance", GetType(DecisionSightDistance)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("Lanes", GetType(Lanes)),  _
         System.Xml.Serialization.XmlElementAttribute("NoPassingZone", GetType(NoPassingZone)),  _
         System.Xml.Serialization.XmlElementAttribute("PlanFeature", GetType(PlanFeature)),  _
         System.Xml.Serialization.XmlElementAttribute("Roadside", GetType(Roadside)),  _
         System.Xml.Serialization.XmlElementAttribute("Speeds", GetType(Speeds)),  _
         System.Xml.Serialization.XmlElementAttribute("TrafficVolume", GetType(TrafficVolume)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType3()
            Get
                Return Me.itemsElementNameField
            End Get
            Set
                Me.itemsElementNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property alignmentRefs() As String()
            Get
                Return Me.alignmentRefsField
            End Get
            Set
                Me.alignmentRefsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surfaceRefs() As String()
            Get
                Return Me.surfaceRefsField
            End Get
            Set
                Me.surfaceRefsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property gradeModelRefs() As String()
            Get
                Return Me.gradeModelRefsField
            End Get
            Set
                Me.gradeModelRefsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property roadTerrain() As roadTerrainType
            Get
                Return Me.roadTerrainField
            End Get
            Set
                Me.roadTerrainField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property roadTerrainSpecified() As Boolean
            Get
                Return Me.roadTerrainFieldSpecified
            End Get
            Set
                Me.roadTerrainFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class BridgeElement
        
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private projectTypeField As bridgeProjectType
        
        Private projectTypeFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property width() As Double
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property widthSpecified() As Boolean
            Get
                Return Me.widthFieldSpecified
            End Get
            Set
                Me.widthFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property projectType() As bridgeProjectType
            Get
                Return Me.projectTypeField
            End Get
            Set
                Me.projectTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property projectTypeSpecified() As Boolean
            Get
                Return Me.projectTypeFieldSpecified
            End Get
            Set
                Me.projectTypeFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Classification
        
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private functionalClassField As functionalClassType
        
        Private functionalClassFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property functionalClass() As functionalClassType
            Get
                Return Me.functionalClassField
            End Get
            Set
                Me.functionalClassField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property functionalClassSpecified() As Boolean
            Get
                Return Me.functionalClassFieldSpecified
            End Get
            Set
                Me.functionalClassFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrashData
        
        Private itemsField() As Object
        
        <System.Xml.Serialization.XmlElementAttribute("CrashHistory", GetType(CrashHistory)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrashHistory
        
        Private itemsField() As Feature
        
        Private yearField As Date
        
        Private yearFieldSpecified As Boolean
        
        Private location1Field As Double
        
        Private location1FieldSpecified As Boolean
        
        Private location2Field As Double
        
        Private location2FieldSpecified As Boolean
        
        Private severityField As crashSeverityType
        
        Private severityFieldSpecified As Boolean
        
        Private intersectionRelationField As crashIntersectionRelation
        
        Private intersectionRelationFieldSpecified As Boolean
        
        Private intersectionLocationField As Double
        
        Private intersectionLocationFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property year() As Date
            Get
                Return Me.yearField
            End Get
            Set
                Me.yearField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property yearSpecified() As Boolean
            Get
                Return Me.yearFieldSpecified
            End Get
            Set
                Me.yearFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute("location-1")>  _
        Public Property location1() As Double
            Get
                Return Me.location1Field
            End Get
            Set
                Me.location1Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property location1Specified() As Boolean
            Get
                Return Me.location1FieldSpecified
            End Get
            Set
                Me.location1FieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute("location-2")>  _
        Public Property location2() As Double
            Get
                Return Me.location2Field
            End Get
            Set
                Me.location2Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property location2Specified() As Boolean
            Get
                Return Me.location2FieldSpecified
            End Get
            Set
                Me.location2FieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property severity() As crashSeverityType
            Get
                Return Me.severityField
            End Get
            Set
                Me.severityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property severitySpecified() As Boolean
            Get
                Return Me.severityFieldSpecified
            End Get
            Set
                Me.severityFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property intersectionRelation() As crashIntersectionRelation
            Get
                Return Me.intersectionRelationField
            End Get
            Set
                Me.intersectionRelationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property intersectionRelationSpecified() As Boolean
            Get
                Return Me.intersectionRelationFieldSpecified
            End Get
            Set
                Me.intersectionRelationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property intersectionLocation() As Double
            Get
                Return Me.intersectionLocationField
            End Get
            Set
                Me.intersectionLocationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property intersectionLocationSpecified() As Boolean
            Get
                Return Me.intersectionLocationFieldSpecified
            End Get
            Set
                Me.intersectionLocationFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class DecisionSightDistance
        
        Private itemsField() As Feature
        
        Private stationField As Double
        
        Private stationFieldSpecified As Boolean
        
        Private maneuverField As maneuverType
        
        Private maneuverFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property station() As Double
            Get
                Return Me.stationField
            End Get
            Set
                Me.stationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stationSpecified() As Boolean
            Get
                Return Me.stationFieldSpecified
            End Get
            Set
                Me.stationFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property maneuver() As maneuverType
            Get
                Return Me.maneuverField
            End Get
            Set
                Me.maneuverField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property maneuverSpecified() As Boolean
            Get
                Return Me.maneuverFieldSpecified
            End Get
            Set
                Me.maneuverFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Lanes
        
        Private itemsField() As Object
        
        <System.Xml.Serialization.XmlElementAttribute("ClimbLane", GetType(ClimbLane)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("OffsetLane", GetType(OffsetLane)),  _
         System.Xml.Serialization.XmlElementAttribute("PassingLane", GetType(PassingLane)),  _
         System.Xml.Serialization.XmlElementAttribute("ThruLane", GetType(ThruLane)),  _
         System.Xml.Serialization.XmlElementAttribute("TurnLane", GetType(TurnLane)),  _
         System.Xml.Serialization.XmlElementAttribute("TwoWayLeftTurnLane", GetType(TwoWayLeftTurnLane)),  _
         System.Xml.Serialization.XmlElementAttribute("WideningLane", GetType(WideningLane))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
End Namespace
