' Maps the lane and roadside records of the LandXML 1.2 namespace onto classes that
' System.Xml.Serialization.XmlSerializer reads and writes, one XML element per class, named after
' the class. Each property simply passes through to a private field with no checks, so anything a
' caller or the deserializer assigns is kept as is. Each numeric or enum attribute has a Boolean
' xxxSpecified partner: the serializer writes the attribute only when that flag is True, and sets
' the flag when it reads the attribute. Child elements arrive in an Items array. Instances share
' no state.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace LandXMLClass
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class ClimbLane
        
        ''' <summary>
        ''' Holds the repeated Feature children of a ClimbLane element; the field stays Nothing on a
        ''' new instance until a caller assigns an array or the deserializer fills it, so readers of
        ''' Items must allow for Nothing.
        ''' </summary>
        Private itemsField() As Feature
        
        ''' <summary>
        ''' Defaults to 0.0, so an instance read from XML without a staStart attribute looks the
        ''' same as one whose attribute was "0" unless staStartFieldSpecified is checked as well.
        ''' </summary>
        Private staStartField As Double
        
        ''' <summary>
        ''' Each *FieldSpecified Boolean in this class starts False, which is why a freshly built
        ''' ClimbLane writes no attributes at all, even though every value field holds 0 or the
        ''' enum's zero member.
        ''' </summary>
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private endFullWidthStaField As Double
        
        Private endFullWidthStaFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        ''' <summary>
        ''' The element name on a plain array makes the Feature items appear as sibling Feature
        ''' elements directly inside ClimbLane, with no wrapping element, and in the array's order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' Returns the stored array itself, not a copy, so changing an element through the
                ' returned reference changes this object's content.
                Return Me.itemsField
            End Get
            Set
                ' Keeps the caller's array reference, so the caller and this object share one
                ' array after the assignment.
                Me.itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer writes the Double in culture-invariant form, so 1250.5 is written as
        ''' "1250.5" whatever the thread's culture is; text that cannot be parsed as a double makes
        ''' Deserialize throw.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                ' The setter does not touch staStartFieldSpecified, so setting staStart to 1200 on
                ' a new object and serializing it still omits the attribute until
                ' staStartSpecified is also set to True.
                Me.staStartField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; the serializer links it to staStart only
        ''' through the name pattern of the member name plus "Specified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                ' Setting this to True without ever assigning staStart writes staStart="0",
                ' because the value field still holds its default.
                Me.staStartFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                ' No check ties staEnd to staStart, so an end value below the start value is
                ' stored and written unchanged.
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
        Public Property beginFullWidthSta() As Double
            Get
                ' beginFullWidthSta is not checked against staStart or staEnd; NaN and infinities
                ' are accepted too and are written in the serializer's invariant text form.
                Return Me.beginFullWidthStaField
            End Get
            Set
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                ' Like the other flags, this is set by the deserializer only when the
                ' beginFullWidthSta attribute is present, so False after a read means the
                ' attribute was absent, not that it was zero.
                Me.beginFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endFullWidthSta() As Double
            Get
                ' endFullWidthSta pairs with beginFullWidthSta but the two are independent: either
                ' can be present without the other, depending only on their flags.
                Return Me.endFullWidthStaField
            End Get
            Set
                Me.endFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endFullWidthStaSpecified() As Boolean
            Get
                Return Me.endFullWidthStaFieldSpecified
            End Get
            Set
                Me.endFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' width accepts any Double, including zero and negative values; no range is enforced here.
        ''' </summary>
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
        
        ''' <summary>
        ''' sideofRoad holds a sideofRoadType value; a new instance holds the enum's zero member,
        ''' which is written only if sideofRoadSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                ' Storing a numeric value that is not a declared sideofRoadType member is allowed
                ' here, but XmlSerializer cannot map such a value to an XML name and fails when it
                ' writes it with the flag set.
                Me.sideofRoadField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                ' Leaving this False drops sideofRoad from the output entirely, which is the only
                ' way to express "no side given", since the enum field always holds some value.
                Me.sideofRoadFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class OffsetLane
        
        ''' <summary>
        ''' OffsetLane has the same Items array and attribute pairs as ClimbLane plus one extra
        ''' pair, fullOffset; the two classes are separate types with no shared base shown, so
        ''' values must be copied member by member, flags included, to turn one into the other.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private endFullWidthStaField As Double
        
        Private endFullWidthStaFieldSpecified As Boolean
        
        ''' <summary>
        ''' fullOffset is the only member that OffsetLane adds to the ClimbLane set; it defaults to
        ''' 0.0 like the other Double fields.
        ''' </summary>
        Private fullOffsetField As Double
        
        Private fullOffsetFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        ''' <summary>
        ''' Each array entry is written as one Feature child of the OffsetLane element; an Items
        ''' value of Nothing writes no Feature children.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                ' Assigning Nothing clears the children, so the next serialization writes none.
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
        
        ''' <summary>
        ''' Reading XML fills staEnd and sets staEndFieldSpecified only when the element carries a
        ''' staEnd attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Code that changes staEnd on an object read from XML without that attribute must also set
        ''' this flag to True, or the new value is silently left out on write.
        ''' </summary>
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
        Public Property beginFullWidthSta() As Double
            Get
                Return Me.beginFullWidthStaField
            End Get
            Set
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                Me.beginFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' endFullWidthSta, like beginFullWidthSta, is kept exactly as assigned; the class does not
        ''' compare it with the stations around it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endFullWidthSta() As Double
            Get
                Return Me.endFullWidthStaField
            End Get
            Set
                Me.endFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endFullWidthStaSpecified() As Boolean
            Get
                Return Me.endFullWidthStaFieldSpecified
            End Get
            Set
                Me.endFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' fullOffset is written as an attribute named "fullOffset" in the element's namespace-free
        ''' attribute set, only when fullOffsetSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fullOffset() As Double
            Get
                Return Me.fullOffsetField
            End Get
            Set
                ' Changing fullOffset leaves fullOffsetSpecified as it was, so a value set on a
                ' new object is dropped on write until the flag is raised.
                Me.fullOffsetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting this flag to False after a read removes fullOffset from later output without
        ''' clearing the stored number.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fullOffsetSpecified() As Boolean
            Get
                Return Me.fullOffsetFieldSpecified
            End Get
            Set
                Me.fullOffsetFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' width on OffsetLane follows the same value-and-flag rule as on ClimbLane, with no limits
        ''' on the number.
        ''' </summary>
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
        
        ''' <summary>
        ''' sideofRoad is read from an attribute whose text must match one of the enum's XML names;
        ''' unmatched text makes Deserialize throw.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        ''' <summary>
        ''' True here while sideofRoad still holds its default writes the name of the enum's zero
        ''' member.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class PassingLane
        
        ''' <summary>
        ''' PassingLane carries exactly the members of ClimbLane: Items plus the staStart, staEnd,
        ''' beginFullWidthSta, endFullWidthSta, width and sideofRoad pairs; only its element name
        ''' differs, so XML of one cannot be read as the other.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private endFullWidthStaField As Double
        
        Private endFullWidthStaFieldSpecified As Boolean
        
        ''' <summary>
        ''' widthField keeps 0.0 until assigned; with widthFieldSpecified False that zero never
        ''' reaches the XML.
        ''' </summary>
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                ' No copy is made on assignment, so filling the array after handing it to this
                ' property still changes what PassingLane serializes.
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
        
        ''' <summary>
        ''' The flag and staStart are independent properties, so they can disagree; the serializer
        ''' trusts the flag, not whether the value is nonzero.
        ''' </summary>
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
        
        ''' <summary>
        ''' beginFullWidthSta on a PassingLane is written only under its flag, exactly as on the
        ''' other lane classes; no derived value is computed from it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property beginFullWidthSta() As Double
            Get
                Return Me.beginFullWidthStaField
            End Get
            Set
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                Me.beginFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endFullWidthSta() As Double
            Get
                Return Me.endFullWidthStaField
            End Get
            Set
                Me.endFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endFullWidthStaSpecified() As Boolean
            Get
                Return Me.endFullWidthStaFieldSpecified
            End Get
            Set
                Me.endFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' For example, width = 3.6 with widthSpecified True is written as width="3.6"; with the
        ''' flag False the attribute is absent and a reader gets 0 with the flag False.
        ''' </summary>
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
        
        ''' <summary>
        ''' The side is stored as the enum value itself; no conversion or default other than the
        ''' enum's zero member applies.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                ' This flag's setter only stores the Boolean; it does not reset sideofRoad when
                ' set to False.
                Me.sideofRoadFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class ThruLane
        
        ''' <summary>
        ''' ThruLane keeps only Items, staStart, staEnd, width and sideofRoad; XmlSerializer does
        ''' not fail on other attributes such as beginFullWidthSta on a ThruLane element but skips
        ''' them, so they are lost on a read and rewrite.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        ''' <summary>
        ''' width is the only size attribute on ThruLane; there is no pair for full-width stations
        ''' or offsets here.
        ''' </summary>
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' Returns Nothing when the element had no Feature children and nothing was
                ' assigned, so loops over Items need a Nothing check first.
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' staStart on ThruLane is read from and written to an attribute of the same name, subject
        ''' to staStartSpecified.
        ''' </summary>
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
                ' staEnd is stored as given; a value equal to staStart is accepted, as is one
                ' below it.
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
        
        ''' <summary>
        ''' width may be set without sideofRoad or the stations; each attribute appears or not
        ''' purely by its own flag.
        ''' </summary>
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
        
        ''' <summary>
        ''' The enum field starts at its zero member on every new ThruLane, whether or not an
        ''' attribute was read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                ' Raising this flag is needed after code assigns sideofRoad on a ThruLane that was
                ' not read with that attribute.
                Me.sideofRoadFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class TurnLane
        
        ''' <summary>
        ''' TurnLane has a beginFullWidthSta pair but no endFullWidthSta, and adds three pairs of
        ''' its own: type, taperType and taperTangentLength, two of which are enum-typed.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        ''' <summary>
        ''' typeField holds a turnLaneType value; like every enum field here it starts at that
        ''' enum's zero member.
        ''' </summary>
        Private typeField As turnLaneType
        
        Private typeFieldSpecified As Boolean
        
        ''' <summary>
        ''' taperTypeField holds a laneTaperType value and is written only when
        ''' taperTypeFieldSpecified is True.
        ''' </summary>
        Private taperTypeField As laneTaperType
        
        Private taperTypeFieldSpecified As Boolean
        
        ''' <summary>
        ''' taperTangentLengthField is a Double with default 0.0; nothing links it to taperType, so
        ''' a length can be written with no taper type and the reverse.
        ''' </summary>
        Private taperTangentLengthField As Double
        
        Private taperTangentLengthFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' The Feature array returned here is the live field; replacing an entry in it
                ' affects the next serialization of this TurnLane.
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
        Public Property beginFullWidthSta() As Double
            Get
                Return Me.beginFullWidthStaField
            End Get
            Set
                ' Because TurnLane has no endFullWidthSta, an endFullWidthSta attribute in input
                ' XML is skipped and not kept on this object.
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                Me.beginFullWidthStaFieldSpecified = value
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
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                Me.sideofRoadFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property is named type and maps to an XML attribute "type"; its text must be one of
        ''' turnLaneType's XML names when read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As turnLaneType
            Get
                Return Me.typeField
            End Get
            Set
                ' Assigning type does not raise typeSpecified, so the attribute is omitted until
                ' the flag is also set.
                Me.typeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialization checks this flag by the name pattern type plus "Specified"; renaming
        ''' either member would break that link and change the output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' taperType maps to attribute "taperType"; a numeric value outside laneTaperType's
        ''' declared members fails when written with the flag set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property taperType() As laneTaperType
            Get
                Return Me.taperTypeField
            End Get
            Set
                Me.taperTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False here drops taperType even when taperTangentLength is written, since each flag
        ''' governs only its own attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property taperTypeSpecified() As Boolean
            Get
                Return Me.taperTypeFieldSpecified
            End Get
            Set
                Me.taperTypeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' taperTangentLength is written in invariant form, so 45.25 appears as "45.25"; there is
        ''' no check that it is positive.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property taperTangentLength() As Double
            Get
                Return Me.taperTangentLengthField
            End Get
            Set
                Me.taperTangentLengthField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A reader sees True here only if the input element had a taperTangentLength attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property taperTangentLengthSpecified() As Boolean
            Get
                Return Me.taperTangentLengthFieldSpecified
            End Get
            Set
                Me.taperTangentLengthFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class TwoWayLeftTurnLane
        
        ''' <summary>
        ''' TwoWayLeftTurnLane has the full ClimbLane member set plus startOffset and endOffset
        ''' pairs, giving seven attribute pairs in all alongside Items.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private endFullWidthStaField As Double
        
        Private endFullWidthStaFieldSpecified As Boolean
        
        ''' <summary>
        ''' startOffsetField and endOffsetField are independent Doubles; the class neither requires
        ''' both nor compares them.
        ''' </summary>
        Private startOffsetField As Double
        
        Private startOffsetFieldSpecified As Boolean
        
        ''' <summary>
        ''' endOffsetField defaults to 0.0 and stays unwritten while endOffsetFieldSpecified is
        ''' False.
        ''' </summary>
        Private endOffsetField As Double
        
        Private endOffsetFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' Nothing here after a read means the element had no Feature children; the class
                ' never creates an empty array itself.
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
        Public Property beginFullWidthSta() As Double
            Get
                Return Me.beginFullWidthStaField
            End Get
            Set
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                Me.beginFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endFullWidthSta() As Double
            Get
                Return Me.endFullWidthStaField
            End Get
            Set
                Me.endFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endFullWidthStaSpecified() As Boolean
            Get
                Return Me.endFullWidthStaFieldSpecified
            End Get
            Set
                Me.endFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' For example, startOffset = 1.8 with startOffsetSpecified True and endOffset unset writes
        ''' startOffset="1.8" and no endOffset attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property startOffset() As Double
            Get
                Return Me.startOffsetField
            End Get
            Set
                Me.startOffsetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This flag is the only record of whether startOffset was given; the stored number alone
        ''' cannot tell 0 from absent.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property startOffsetSpecified() As Boolean
            Get
                Return Me.startOffsetFieldSpecified
            End Get
            Set
                Me.startOffsetFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' endOffset is kept as assigned; a value different in sign from startOffset is accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endOffset() As Double
            Get
                Return Me.endOffsetField
            End Get
            Set
                Me.endOffsetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set this to True after assigning endOffset, or the value is dropped on write.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endOffsetSpecified() As Boolean
            Get
                Return Me.endOffsetFieldSpecified
            End Get
            Set
                Me.endOffsetFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' width here is separate from the two offsets; no value is derived from the others.
        ''' </summary>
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
        
        ''' <summary>
        ''' sideofRoad on this class follows the same enum rules as on the other lanes: unmatched
        ''' text on read throws, undeclared values fail on write.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class WideningLane
        
        ''' <summary>
        ''' WideningLane has the ClimbLane member set plus offset and widening pairs, eight
        ''' attribute pairs in all alongside Items.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        Private beginFullWidthStaField As Double
        
        Private beginFullWidthStaFieldSpecified As Boolean
        
        Private endFullWidthStaField As Double
        
        Private endFullWidthStaFieldSpecified As Boolean
        
        ''' <summary>
        ''' offsetField defaults to 0.0 and is written as attribute "offset" only under
        ''' offsetFieldSpecified.
        ''' </summary>
        Private offsetField As Double
        
        Private offsetFieldSpecified As Boolean
        
        ''' <summary>
        ''' wideningField is a Double independent of widthField; neither is computed from the other.
        ''' </summary>
        Private wideningField As Double
        
        Private wideningFieldSpecified As Boolean
        
        Private widthField As Double
        
        Private widthFieldSpecified As Boolean
        
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' Same shared-reference rule as the other Items getters: callers receive the
                ' stored array itself.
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
        Public Property beginFullWidthSta() As Double
            Get
                Return Me.beginFullWidthStaField
            End Get
            Set
                Me.beginFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property beginFullWidthStaSpecified() As Boolean
            Get
                Return Me.beginFullWidthStaFieldSpecified
            End Get
            Set
                Me.beginFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endFullWidthSta() As Double
            Get
                Return Me.endFullWidthStaField
            End Get
            Set
                Me.endFullWidthStaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endFullWidthStaSpecified() As Boolean
            Get
                Return Me.endFullWidthStaFieldSpecified
            End Get
            Set
                Me.endFullWidthStaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' offset accepts any Double without a range check; negative values are stored and written
        ''' unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property offset() As Double
            Get
                Return Me.offsetField
            End Get
            Set
                Me.offsetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property offsetSpecified() As Boolean
            Get
                Return Me.offsetFieldSpecified
            End Get
            Set
                Me.offsetFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets escape widening because Widening is a Visual Basic keyword; the XML
        ''' attribute name is still "widening", taken from the member name without brackets.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [widening]() As Double
            Get
                Return Me.wideningField
            End Get
            Set
                Me.wideningField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This flag keeps its plain name, and the serializer pairs it with the bracketed widening
        ''' property by that name.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property wideningSpecified() As Boolean
            Get
                Return Me.wideningFieldSpecified
            End Get
            Set
                Me.wideningFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' width and widening may both be present, and the class does not compare them.
        ''' </summary>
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
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                ' The setter stores the enum without validation; checking happens only when the
                ' object is serialized.
                Me.sideofRoadField = value
            End Set
        End Property
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class NoPassingZone
        
        ''' <summary>
        ''' NoPassingZone has only Items, staStart, staEnd and sideofRoad, with no width or
        ''' full-width stations.
        ''' </summary>
        Private itemsField() As Feature
        
        Private staStartField As Double
        
        Private staStartFieldSpecified As Boolean
        
        Private staEndField As Double
        
        Private staEndFieldSpecified As Boolean
        
        ''' <summary>
        ''' sideofRoadField starts at the enum's zero member, so a NoPassingZone built in code needs
        ''' both the value and sideofRoadFieldSpecified set to record a side.
        ''' </summary>
        Private sideofRoadField As sideofRoadType
        
        Private sideofRoadFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Items() As Feature()
            Get
                ' Feature children of a NoPassingZone element are returned here in document order.
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' staStart and staEnd are the only numeric attributes on this class, each gated by its own
        ''' Specified flag.
        ''' </summary>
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
        
        ''' <summary>
        ''' A sideofRoad attribute read from XML sets both the value and its flag, so rewriting a
        ''' read object keeps the attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Clearing this flag after a read removes sideofRoad from the output without altering the
        ''' stored enum value.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Roadside
        
        ''' <summary>
        ''' Unlike the lane classes, Roadside holds its children in one Object array whose entries
        ''' may be any of the seven element types listed on Items, kept in document order.
        ''' </summary>
        Private itemsField() As Object
        
        ''' <summary>
        ''' On read, each child element's name picks the type created, so a Ditch element becomes a
        ''' Ditch object; on write, each entry's run-time type picks the element name, so an array
        ''' of Ditch, Feature, Ditch writes Ditch, Feature, Ditch in that order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("BikeFacilities", GetType(BikeFacilities)),  _
         System.Xml.Serialization.XmlElementAttribute("Ditch", GetType(Ditch)),  _
         System.Xml.Serialization.XmlElementAttribute("DrivewayDensity", GetType(DrivewayDensity)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("HazardRating", GetType(HazardRating)),  _
         System.Xml.Serialization.XmlElementAttribute("ObstructionOffset", GetType(ObstructionOffset)),  _
         System.Xml.Serialization.XmlElementAttribute("RoadSign", GetType(RoadSign))>  _
        Public Property Items() As Object()
            Get
                ' Callers must test each entry's type, for example with TypeOf, before using it,
                ' since the array is typed Object.
                Return Me.itemsField
            End Get
            Set
                ' An entry whose type is not one of the seven listed makes serialization throw
                ' InvalidOperationException when the array is written.
                Me.itemsField = value
            End Set
        End Property
    End Class
    
End Namespace
