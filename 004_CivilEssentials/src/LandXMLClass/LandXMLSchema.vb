' Maps parcel, address, pipe-network and unit-setting elements of the LandXML 1.2 schema onto
' classes that System.Xml.Serialization.XmlSerializer reads and writes. Each class keeps one
' private backing field per public property. The attributes on each property decide whether it
' becomes an XML attribute, a child element, a text node or nothing at all. The classes nest the
' way the elements do: Parcel carries LocationAddress, Exclusions, Title and VolumeGeom among its
' Items, and PipeNetworks holds PipeNetwork, which holds Structs, which holds Units wrapping
' Imperial or Metric. Optional numeric and enum attributes pair a value with an ignored Boolean
' Specified flag, so callers must set both for the value to be written.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace LandXMLClass
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Parcel
        
        ''' <summary>
        ''' All classes here share the same class attributes. AnonymousType means the XML type has
        ''' no schema type name of its own, and XmlRoot lets each class also serve as the top
        ''' element of a document. DebuggerStepThrough makes the debugger skip over these accessors.
        ''' This field backs Items, a mixed list of child elements in which each entry's element
        ''' name follows from its runtime type.
        ''' </summary>
        Private itemsField() As Object
        
        Private featureField() As Feature
        
        Private nameField As String
        
        Private oIDField As String
        
        ''' <summary>
        ''' Holds 0.0 until assigned. On its own it cannot tell a missing area attribute from a real
        ''' zero area, so presence is tracked in areaFieldSpecified.
        ''' </summary>
        Private areaField As Double
        
        ''' <summary>
        ''' False on a new Parcel, so the area attribute is left out even though areaField holds
        ''' 0.0. The serializer sets this flag to True when it reads an area attribute.
        ''' </summary>
        Private areaFieldSpecified As Boolean
        
        Private descField As String
        
        Private dirClosureField As Double
        
        Private dirClosureFieldSpecified As Boolean
        
        Private distClosureField As Double
        
        Private distClosureFieldSpecified As Boolean
        
        Private ownerField As String
        
        Private parcelTypeField As String
        
        Private setbackFrontField As Double
        
        Private setbackFrontFieldSpecified As Boolean
        
        Private setbackRearField As Double
        
        Private setbackRearFieldSpecified As Boolean
        
        Private setbackSideField As Double
        
        Private setbackSideFieldSpecified As Boolean
        
        ''' <summary>
        ''' Typed by the parcelStateType enum, unlike VolumeGeom, PipeNetworks and PipeNetwork,
        ''' which use stateType for their state attribute.
        ''' </summary>
        Private stateField As parcelStateType
        
        Private stateFieldSpecified As Boolean
        
        Private taxIdField As String
        
        Private classField As String
        
        Private useOfParcelField As String
        
        Private parcelFormatField As String
        
        Private buildingNoField As String
        
        Private buildingLevelNoField As String
        
        Private volumeField As String
        
        Private pclRefField As String
        
        Private lotEntitlementsField As String
        
        Private liabilityApportionmentField As String
        
        ''' <summary>
        ''' Each XmlElementAttribute pairs an element name with a type. On write, the serializer
        ''' names each entry by its runtime type, so a Title object becomes a Title element. On
        ''' read, it builds the matching type for whichever of the seven names it meets. Entries are
        ''' written in array order, so Items = {title, coordGeom} yields Title and then CoordGeom.
        ''' An entry of an unlisted type makes Serialize throw InvalidOperationException. Readers
        ''' get back plain Objects and must test each with TypeOf before casting.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Center", GetType(PointType)),  _
         System.Xml.Serialization.XmlElementAttribute("CoordGeom", GetType(CoordGeom)),  _
         System.Xml.Serialization.XmlElementAttribute("Exclusions", GetType(Exclusions)),  _
         System.Xml.Serialization.XmlElementAttribute("LocationAddress", GetType(LocationAddress)),  _
         System.Xml.Serialization.XmlElementAttribute("Parcels", GetType(Parcels)),  _
         System.Xml.Serialization.XmlElementAttribute("Title", GetType(Title)),  _
         System.Xml.Serialization.XmlElementAttribute("VolumeGeom", GetType(VolumeGeom))>  _
        Public Property Items() As Object()
            Get
                ' Returns the stored array itself rather than a copy, so changes made through the
                ' returned reference appear in the next serialization.
                Return Me.itemsField
            End Get
            Set
                ' Keeps the caller's array reference as is, with no copying or type check. An
                ' entry of an unlisted type is accepted here and only fails later, when the Parcel
                ' is serialized.
                Me.itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because XmlElementAttribute sits on an array, Feature children are written flat under
        ''' Parcel with no wrapping element. The serializer emits members in the order they are
        ''' declared, so Items entries come before Feature entries. Moving this property changes the
        ''' element order in the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A string attribute is written only when its value is not Nothing. An empty string still
        ''' produces name="", so Nothing and "" give different XML.
        ''' </summary>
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
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Double cannot be Nothing, so presence is carried by areaSpecified. The attribute is
        ''' written only when that flag is True. Example: area = 512.25 with areaSpecified left
        ''' False writes no area attribute. Values go through XmlConvert, so the decimal separator
        ''' is always a dot whatever the thread culture is.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property area() As Double
            Get
                Return Me.areaField
            End Get
            Set
                Me.areaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. The serializer links it to area purely by the
        ''' area plus Specified naming convention, so renaming either property silently breaks the
        ''' link and area is then always written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property areaSpecified() As Boolean
            Get
                Return Me.areaFieldSpecified
            End Get
            Set
                Me.areaFieldSpecified = value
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
        
        ''' <summary>
        ''' Follows the same pairing rule as area. After reading a document without dirClosure, the
        ''' value stays 0.0 and dirClosureSpecified stays False, so only the flag tells an absent
        ''' closure from a zero one.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dirClosure() As Double
            Get
                Return Me.dirClosureField
            End Get
            Set
                Me.dirClosureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dirClosureSpecified() As Boolean
            Get
                Return Me.dirClosureFieldSpecified
            End Get
            Set
                Me.dirClosureFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when distClosureSpecified is True. Setting dirClosureSpecified has no
        ''' effect on this attribute, since each closure value has its own flag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property distClosure() As Double
            Get
                Return Me.distClosureField
            End Get
            Set
                Me.distClosureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property distClosureSpecified() As Boolean
            Get
                Return Me.distClosureFieldSpecified
            End Get
            Set
                Me.distClosureFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain string attributes such as owner and parcelType are passed through with no check
        ''' against any list of allowed values. Any text is accepted and written back unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property owner() As String
            Get
                Return Me.ownerField
            End Get
            Set
                Me.ownerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property parcelType() As String
            Get
                Return Me.parcelTypeField
            End Get
            Set
                Me.parcelTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each of the three setbacks has its own flag. Setting setbackFront = 6 with
        ''' setbackFrontSpecified = True writes only setbackFront="6", and setbackRear and
        ''' setbackSide stay absent until their own flags are set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property setbackFront() As Double
            Get
                Return Me.setbackFrontField
            End Get
            Set
                Me.setbackFrontField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property setbackFrontSpecified() As Boolean
            Get
                Return Me.setbackFrontFieldSpecified
            End Get
            Set
                Me.setbackFrontFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property setbackRear() As Double
            Get
                Return Me.setbackRearField
            End Get
            Set
                Me.setbackRearField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property setbackRearSpecified() As Boolean
            Get
                Return Me.setbackRearFieldSpecified
            End Get
            Set
                Me.setbackRearFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property setbackSide() As Double
            Get
                Return Me.setbackSideField
            End Get
            Set
                Me.setbackSideField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property setbackSideSpecified() As Boolean
            Get
                Return Me.setbackSideFieldSpecified
            End Get
            Set
                Me.setbackSideFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because this is an enum, attribute text that matches none of the members' XML names
        ''' makes Deserialize throw InvalidOperationException. On write, the member's XML name is
        ''' emitted rather than its number, and only when stateSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As parcelStateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must be set to True together with state. Otherwise an assigned state is dropped on write
        ''' and a later read returns the enum's zero value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property taxId() As String
            Get
                Return Me.taxIdField
            End Get
            Set
                Me.taxIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Class. The XML attribute name comes from
        ''' the identifier itself, so it is read and written as class.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [class]() As String
            Get
                Return Me.classField
            End Get
            Set
                Me.classField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property useOfParcel() As String
            Get
                Return Me.useOfParcelField
            End Get
            Set
                Me.useOfParcelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property parcelFormat() As String
            Get
                Return Me.parcelFormatField
            End Get
            Set
                Me.parcelFormatField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property buildingNo() As String
            Get
                Return Me.buildingNoField
            End Get
            Set
                Me.buildingNoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property buildingLevelNo() As String
            Get
                Return Me.buildingLevelNoField
            End Get
            Set
                Me.buildingLevelNoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A plain string attribute. Nothing in Parcel connects it to any VolumeGeom entry in
        ''' Items; the two are stored and written independently.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property volume() As String
            Get
                Return Me.volumeField
            End Get
            Set
                Me.volumeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared here as a single string, which is written verbatim. RoadName and
        ''' AdministrativeArea declare pclRef as a string array, which is written as a
        ''' space-separated list.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pclRef() As String
            Get
                Return Me.pclRefField
            End Get
            Set
                Me.pclRefField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property lotEntitlements() As String
            Get
                Return Me.lotEntitlementsField
            End Get
            Set
                Me.lotEntitlementsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property liabilityApportionment() As String
            Get
                Return Me.liabilityApportionmentField
            End Get
            Set
                Me.liabilityApportionmentField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Exclusions
        
        ''' <summary>
        ''' Exclusions has two attributes and free text content. It reaches a document through the
        ''' Exclusions entry of Parcel.Items.
        ''' </summary>
        Private exclusionTypeField As String
        
        ''' <summary>
        ''' Unlike Parcel.area, this has no Specified partner, so the attribute is always written,
        ''' as area="0" when never set. A document without it reads back as 0.
        ''' </summary>
        Private areaField As Double
        
        Private textField() As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property exclusionType() As String
            Get
                Return Me.exclusionTypeField
            End Get
            Set
                Me.exclusionTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property area() As Double
            Get
                Return Me.areaField
            End Get
            Set
                Me.areaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText on a string array collects the element's text nodes into the array on read. On
        ''' write, the strings are emitted back to back with no separator, so {"road", "reserve"}
        ''' comes out as roadreserve. A Nothing array writes an element with no text.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class LocationAddress
        
        ''' <summary>
        ''' Holds one address as four repeated child lists plus attributes. Each list is written
        ''' flat, one element per array entry, in declaration order: ComplexName, RoadName,
        ''' AdministrativeArea, then AddressPoint.
        ''' </summary>
        Private complexNameField() As ComplexName
        
        Private roadNameField() As RoadName
        
        Private administrativeAreaField() As AdministrativeArea
        
        Private addressPointField() As AddressPoint
        
        Private addressTypeField As String
        
        Private flatTypeField As String
        
        Private flatNumberField As String
        
        Private floorLevelTypeField As String
        
        Private floorLevelNumberField As String
        
        ''' <summary>
        ''' The two house numbers carry separate flags. A range such as 12 to 18 needs numberFirst =
        ''' 12, numberLast = 18 and both flags True; with only numberFirstSpecified set, just
        ''' numberFirst="12" is written.
        ''' </summary>
        Private numberFirstField As Integer
        
        Private numberFirstFieldSpecified As Boolean
        
        Private numberSuffixFirstField As String
        
        Private numberLastField As Integer
        
        Private numberLastFieldSpecified As Boolean
        
        Private numberSuffixLastField As String
        
        ''' <summary>
        ''' A Nothing array writes no ComplexName elements. Each entry otherwise becomes one
        ''' ComplexName element, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ComplexName")>  _
        Public Property ComplexName() As ComplexName()
            Get
                Return Me.complexNameField
            End Get
            Set
                Me.complexNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("RoadName")>  _
        Public Property RoadName() As RoadName()
            Get
                Return Me.roadNameField
            End Get
            Set
                Me.roadNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("AdministrativeArea")>  _
        Public Property AdministrativeArea() As AdministrativeArea()
            Get
                Return Me.administrativeAreaField
            End Get
            Set
                Me.administrativeAreaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Entries are AddressPoint objects, which inherit PointType. Each entry therefore carries
        ''' the serializable members declared on PointType as well as its own addressPointType
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("AddressPoint")>  _
        Public Property AddressPoint() As AddressPoint()
            Get
                Return Me.addressPointField
            End Get
            Set
                Me.addressPointField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property addressType() As String
            Get
                Return Me.addressTypeField
            End Get
            Set
                Me.addressTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property flatType() As String
            Get
                Return Me.flatTypeField
            End Get
            Set
                Me.flatTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property flatNumber() As String
            Get
                Return Me.flatNumberField
            End Get
            Set
                Me.flatNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property floorLevelType() As String
            Get
                Return Me.floorLevelTypeField
            End Get
            Set
                Me.floorLevelTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property floorLevelNumber() As String
            Get
                Return Me.floorLevelNumberField
            End Get
            Set
                Me.floorLevelNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer attribute that cannot be Nothing, so it is written only when
        ''' numberFirstSpecified is True. Text that does not parse as an integer makes Deserialize
        ''' throw.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numberFirst() As Integer
            Get
                Return Me.numberFirstField
            End Get
            Set
                Me.numberFirstField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer sets this to True when numberFirst is present in the input, so callers
        ''' reading a document should check it before trusting numberFirst's value of 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property numberFirstSpecified() As Boolean
            Get
                Return Me.numberFirstFieldSpecified
            End Get
            Set
                Me.numberFirstFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numberSuffixFirst() As String
            Get
                Return Me.numberSuffixFirstField
            End Get
            Set
                Me.numberSuffixFirstField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of numberFirst: nothing here requires numberLast to be greater than or equal
        ''' to numberFirst, or requires numberFirst to be set when numberLast is.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numberLast() As Integer
            Get
                Return Me.numberLastField
            End Get
            Set
                Me.numberLastField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property numberLastSpecified() As Boolean
            Get
                Return Me.numberLastFieldSpecified
            End Get
            Set
                Me.numberLastFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The suffix strings are separate attributes and are written whenever they are not
        ''' Nothing, even if the matching number's flag is False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numberSuffixLast() As String
            Get
                Return Me.numberSuffixLastField
            End Get
            Set
                Me.numberSuffixLastField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class ComplexName
        
        ''' <summary>
        ''' ComplexName has only attributes and no child content. It is reached through
        ''' LocationAddress.ComplexName.
        ''' </summary>
        Private descField As String
        
        Private priorityField As Integer
        
        Private priorityFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gated by prioritySpecified, so an unassigned priority is omitted rather than written as
        ''' priority="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property priority() As Integer
            Get
                Return Me.priorityField
            End Get
            Set
                Me.priorityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property prioritySpecified() As Boolean
            Get
                Return Me.priorityFieldSpecified
            End Get
            Set
                Me.priorityFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class RoadName
        
        Private roadNameTypeField As String
        
        Private roadNameField As String
        
        Private roadNameSuffixField As String
        
        Private roadTypeField As String
        
        ''' <summary>
        ''' A string array backs one attribute, not several elements.
        ''' </summary>
        Private pclRefField() As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property roadNameType() As String
            Get
                Return Me.roadNameTypeField
            End Get
            Set
                Me.roadNameTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property roadName() As String
            Get
                Return Me.roadNameField
            End Get
            Set
                Me.roadNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property roadNameSuffix() As String
            Get
                Return Me.roadNameSuffixField
            End Get
            Set
                Me.roadNameSuffixField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property roadType() As String
            Get
                Return Me.roadTypeField
            End Get
            Set
                Me.roadTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAttribute on a string array produces a single space-separated value: {"A1", "B2"}
        ''' writes pclRef="A1 B2". Reading splits on whitespace, so an entry that itself contains a
        ''' space comes back as two entries.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pclRef() As String()
            Get
                Return Me.pclRefField
            End Get
            Set
                Me.pclRefField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class AdministrativeArea
        
        ''' <summary>
        ''' AdministrativeArea mirrors RoadName's layout: three string attributes plus a pclRef
        ''' list, reached through LocationAddress.AdministrativeArea.
        ''' </summary>
        Private adminAreaTypeField As String
        
        Private adminAreaNameField As String
        
        Private adminAreaCodeField As String
        
        Private pclRefField() As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property adminAreaType() As String
            Get
                Return Me.adminAreaTypeField
            End Get
            Set
                Me.adminAreaTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property adminAreaName() As String
            Get
                Return Me.adminAreaNameField
            End Get
            Set
                Me.adminAreaNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property adminAreaCode() As String
            Get
                Return Me.adminAreaCodeField
            End Get
            Set
                Me.adminAreaCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as one space-separated attribute, exactly as RoadName.pclRef is, with the
        ''' same splitting on read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pclRef() As String()
            Get
                Return Me.pclRefField
            End Get
            Set
                Me.pclRefField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class AddressPoint
        Inherits PointType
        
        ''' <summary>
        ''' This is the only member AddressPoint adds. Everything else it serializes comes from
        ''' PointType through inheritance.
        ''' </summary>
        Private addressPointTypeField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property addressPointType() As String
            Get
                Return Me.addressPointTypeField
            End Get
            Set
                Me.addressPointTypeField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Title
        
        ''' <summary>
        ''' Title has name and titleType attributes and free text content. It reaches a Parcel
        ''' through the Title entry of Parcel.Items.
        ''' </summary>
        Private nameField As String
        
        Private titleTypeField As String
        
        Private textField() As String
        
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
        Public Property titleType() As String
            Get
                Return Me.titleTypeField
            End Get
            Set
                Me.titleTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same text rule as Exclusions.Text: the text nodes are gathered on read, and
        ''' the strings are concatenated with no separator on write.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class VolumeGeom
        
        ''' <summary>
        ''' Unlike Parcel.Items, this array has a single element type. Every entry is written as a
        ''' CoordGeom element, so the name Items implies no choice of types here.
        ''' </summary>
        Private itemsField() As CoordGeom
        
        Private descField As String
        
        Private nameField As String
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        Private oIDField As String
        
        ''' <summary>
        ''' Entries are written in array order, and a Nothing array writes no CoordGeom children.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CoordGeom")>  _
        Public Property Items() As CoordGeom()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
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
        
        ''' <summary>
        ''' Governs whether the state attribute is written, following the same Specified rule used
        ''' throughout the file.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class PipeNetworks
        
        ''' <summary>
        ''' PipeNetworks is the top of the pipe-network branch. It holds PipeNetwork children
        ''' followed by Feature children, plus desc, name and an optional state.
        ''' </summary>
        Private pipeNetworkField() As PipeNetwork
        
        Private featureField() As Feature
        
        Private descField As String
        
        Private nameField As String
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        ''' <summary>
        ''' Each PipeNetwork entry becomes one PipeNetwork element directly under PipeNetworks, in
        ''' array order, ahead of the Feature elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PipeNetwork")>  _
        Public Property PipeNetwork() As PipeNetwork()
            Get
                Return Me.pipeNetworkField
            End Get
            Set
                Me.pipeNetworkField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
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
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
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
        
        ''' <summary>
        ''' While this is False, state is left out of the output whatever value it holds.
        ''' </summary>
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
    Partial Public Class PipeNetwork
        
        ''' <summary>
        ''' Structs and Pipes are single objects rather than arrays. With no XmlElementAttribute,
        ''' each child element takes its property name. A Nothing value writes no element, and a
        ''' missing element leaves the property Nothing after reading.
        ''' </summary>
        Private structsField As Structs
        
        Private pipesField As Pipes
        
        Private featureField() As Feature
        
        Private nameField As String
        
        ''' <summary>
        ''' This enum has neither a Specified partner nor a DefaultValue, so pipeNetType is always
        ''' written. When never assigned, it holds the enum's zero value, and that is what gets
        ''' emitted.
        ''' </summary>
        Private pipeNetTypeField As pipeNetworkType
        
        Private alignmentRefField As String
        
        Private descField As String
        
        Private oIDField As String
        
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written before Pipes and Feature because of declaration order. Code that reads this
        ''' after deserializing must allow for Nothing when the input had no Structs element.
        ''' </summary>
        Public Property Structs() As Structs
            Get
                Return Me.structsField
            End Get
            Set
                Me.structsField = value
            End Set
        End Property
        
        Public Property Pipes() As Pipes
            Get
                Return Me.pipesField
            End Get
            Set
                Me.pipesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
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
        
        ''' <summary>
        ''' Attribute text that matches none of the pipeNetworkType members makes Deserialize throw
        ''' InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pipeNetType() As pipeNetworkType
            Get
                Return Me.pipeNetTypeField
            End Get
            Set
                Me.pipeNetTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored and written as plain text. No member here resolves it against an alignment or
        ''' checks that it refers to anything.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property alignmentRef() As String
            Get
                Return Me.alignmentRefField
            End Get
            Set
                Me.alignmentRefField = value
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
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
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
    Partial Public Class Structs
        
        ''' <summary>
        ''' Children are written in declaration order: Units first, then the Struct list, then
        ''' Feature. Units is a single object, and Nothing writes no Units element.
        ''' </summary>
        Private unitsField As Units
        
        Private structField() As [Struct]
        
        Private featureField() As Feature
        
        Public Property Units() As Units
            Get
                Return Me.unitsField
            End Get
            Set
                Me.unitsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is fixed as Struct by the attribute. Each array entry becomes one
        ''' Struct element, in order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Struct")>  _
        Public Property [Struct]() As [Struct]()
            Get
                Return Me.structField
            End Get
            Set
                Me.structField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Units
        
        ''' <summary>
        ''' Holds at most one object. The two XmlElementAttribute entries make the serializer name
        ''' the element from the runtime type, Imperial or Metric. Reading whichever of those
        ''' elements is present sets Item to that type. Any other type throws on serialize, and
        ''' callers should test with TypeOf before casting.
        ''' </summary>
        Private itemField As Object
        
        <System.Xml.Serialization.XmlElementAttribute("Imperial", GetType(Imperial)),  _
         System.Xml.Serialization.XmlElementAttribute("Metric", GetType(Metric))>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Imperial
        
        ''' <summary>
        ''' The first five unit enums have neither a Specified flag nor a DefaultValue. All five are
        ''' always written, using the enum's zero value when never assigned.
        ''' </summary>
        Private areaUnitField As impArea
        
        Private linearUnitField As impLinear
        
        Private volumeUnitField As impVolume
        
        Private temperatureUnitField As impTemperature
        
        Private pressureUnitField As impPressure
        
        Private diameterUnitField As impDiameter
        
        ''' <summary>
        ''' Diameter, width, height, velocity and flow units are optional. Each is written only when
        ''' its own Specified flag is True.
        ''' </summary>
        Private diameterUnitFieldSpecified As Boolean
        
        Private widthUnitField As impWidth
        
        Private widthUnitFieldSpecified As Boolean
        
        Private heightUnitField As impHeight
        
        Private heightUnitFieldSpecified As Boolean
        
        Private velocityUnitField As impVelocity
        
        Private velocityUnitFieldSpecified As Boolean
        
        Private flowUnitField As impFlow
        
        Private flowUnitFieldSpecified As Boolean
        
        ''' <summary>
        ''' The initializer and the DefaultValueAttribute on angularUnit both name radians and must
        ''' agree. The initializer supplies radians when a document omits the attribute, and
        ''' DefaultValue makes the writer skip the attribute when the value is radians. Example:
        ''' angularUnit left at radians writes no angularUnit attribute, and reading that output
        ''' back yields radians again.
        ''' </summary>
        Private angularUnitField As angularType = angularType.radians
        
        ''' <summary>
        ''' Direction units follow the same default pairing as angular units but are stored
        ''' separately. Setting angularUnit leaves directionUnit at radians.
        ''' </summary>
        Private directionUnitField As angularType = angularType.radians
        
        ''' <summary>
        ''' Defaults to decimaldegrees through both this initializer and the DefaultValue on
        ''' latLongAngularUnit. An Imperial element without latLongAngularUnit therefore reads back
        ''' as decimaldegrees.
        ''' </summary>
        Private latLongAngularUnitField As latLongAngularType = latLongAngularType.decimaldegrees
        
        ''' <summary>
        ''' Defaults to meter even in this Imperial block. Any other elevation unit is written
        ''' explicitly, while meter itself is left out of the output and restored by this
        ''' initializer on read.
        ''' </summary>
        Private elevationUnitField As elevationType = elevationType.meter
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property areaUnit() As impArea
            Get
                Return Me.areaUnitField
            End Get
            Set
                Me.areaUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, since there is no flag or default to suppress it. A document missing
        ''' linearUnit reads back with the enum's zero value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property linearUnit() As impLinear
            Get
                Return Me.linearUnitField
            End Get
            Set
                Me.linearUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property volumeUnit() As impVolume
            Get
                Return Me.volumeUnitField
            End Get
            Set
                Me.volumeUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property temperatureUnit() As impTemperature
            Get
                Return Me.temperatureUnitField
            End Get
            Set
                Me.temperatureUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pressureUnit() As impPressure
            Get
                Return Me.pressureUnitField
            End Get
            Set
                Me.pressureUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is kept even while diameterUnitSpecified is False. It only reaches the XML
        ''' once the flag is set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property diameterUnit() As impDiameter
            Get
                Return Me.diameterUnitField
            End Get
            Set
                Me.diameterUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer sets this to True on read when diameterUnit is present, so it is the only
        ''' way to tell an absent diameter unit from the enum's zero value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property diameterUnitSpecified() As Boolean
            Get
                Return Me.diameterUnitFieldSpecified
            End Get
            Set
                Me.diameterUnitFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property widthUnit() As impWidth
            Get
                Return Me.widthUnitField
            End Get
            Set
                Me.widthUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property widthUnitSpecified() As Boolean
            Get
                Return Me.widthUnitFieldSpecified
            End Get
            Set
                Me.widthUnitFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property heightUnit() As impHeight
            Get
                Return Me.heightUnitField
            End Get
            Set
                Me.heightUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property heightUnitSpecified() As Boolean
            Get
                Return Me.heightUnitFieldSpecified
            End Get
            Set
                Me.heightUnitFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property velocityUnit() As impVelocity
            Get
                Return Me.velocityUnitField
            End Get
            Set
                Me.velocityUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property velocityUnitSpecified() As Boolean
            Get
                Return Me.velocityUnitFieldSpecified
            End Get
            Set
                Me.velocityUnitFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flow unit is the last optional unit. Like the others, it is written only when
        ''' flowUnitSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property flowUnit() As impFlow
            Get
                Return Me.flowUnitField
            End Get
            Set
                Me.flowUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property flowUnitSpecified() As Boolean
            Get
                Return Me.flowUnitFieldSpecified
            End Get
            Set
                Me.flowUnitFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' If this DefaultValue changed while the field initializer stayed radians, a value equal
        ''' to the new default would be dropped on write and then read back as radians, so a round
        ''' trip would alter the data.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(angularType.radians)>  _
        Public Property angularUnit() As angularType
            Get
                Return Me.angularUnitField
            End Get
            Set
                Me.angularUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Omitted from the output whenever it equals radians. Any other angularType member is
        ''' written by its XML name.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(angularType.radians)>  _
        Public Property directionUnit() As angularType
            Get
                Return Me.directionUnitField
            End Get
            Set
                Me.directionUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The same omit-on-default rule applies: a value of decimaldegrees is never written, and a
        ''' missing attribute reads back as decimaldegrees.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(latLongAngularType.decimaldegrees)>  _
        Public Property latLongAngularUnit() As latLongAngularType
            Get
                Return Me.latLongAngularUnitField
            End Get
            Set
                Me.latLongAngularUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A value of meter is never written, and any other elevationType member is always written.
        ''' Elevation in an Imperial block is therefore visible in the XML only when it differs from
        ''' meter.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(elevationType.meter)>  _
        Public Property elevationUnit() As elevationType
            Get
                Return Me.elevationUnitField
            End Get
            Set
                Me.elevationUnitField = value
            End Set
        End Property
    End Class
    
End Namespace
