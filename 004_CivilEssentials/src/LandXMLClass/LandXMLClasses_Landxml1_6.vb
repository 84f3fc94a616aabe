' Declares enumerations whose XML serialization attributes tie them to the LandXML-1.2 namespace.
' They fall into two groups. The choice-type enums are hidden from the schema and carry only
' element names. The others map XML text to members, and XmlEnum supplies spellings that contain
' spaces or hyphens. None of them holds state or runs code, so any behaviour comes from how the
' XML serializer reads their attributes.
Option Explicit On

Namespace LandXMLClass

  ''' <summary>
  ''' IncludeInSchema:=False keeps this enum out of any generated schema. When it is used as a
  ''' choice identifier, each member name must equal an element name, so an &lt;End&gt; element maps
  ''' to ItemsChoiceType.End, and renaming a member breaks that match.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemsChoiceType

    Center

    ''' <summary>
    ''' The brackets only let End be used as a name; the serialized element name stays End.
    ''' </summary>
    [End]

    Feature

    PI

    Start
  End Enum

  ''' <summary>
  ''' This enum shares names with ItemsChoiceType but is a separate type with its own numbering.
  ''' Start is 2 here and 4 there, so a numeric cast between the two gives the wrong member.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemsChoiceType1

    [End]

    PI

    Start
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemsChoiceType2

    AdverseSE

    BeginRunoffSta

    BeginRunoutSta

    EndofRunoutSta

    Feature

    FullSuperSta

    FullSuperelev

    RunoffSta

    StartofRunoutSta
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemsChoiceType3

    BridgeElement

    Classification

    CrashData

    DecisionSightDistance

    Feature

    Lanes

    NoPassingZone

    PlanFeature

    Roadside

    Speeds

    TrafficVolume
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemChoiceType

    PntList2D

    PntList3D
  End Enum


  ''' <summary>
  ''' Another choice enum with its own numbering: CircStruct is 0 and RectStruct is 4, in
  ''' declaration order.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemChoiceType1

    CircStruct

    Connection

    InletStruct

    OutletStruct

    RectStruct
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2", IncludeInSchema:=False)>
  Public Enum ItemChoiceType2

    ''' <summary>
    ''' Same two names as ItemChoiceType, but a distinct type, so values of one are not assignable
    ''' to the other without conversion.
    ''' </summary>
    PntList2D

    PntList3D
  End Enum

  ''' <summary>
  ''' XmlRoot lets this enum be serialized on its own as &lt;AdverseSE&gt;adverse&lt;/AdverseSE&gt;.
  ''' IsNullable:=False means no xsi:nil form is written for it.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2"),
   System.Xml.Serialization.XmlRootAttribute("AdverseSE", Namespace:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
  Public Enum adverseSEType
    ''' <summary>
    ''' A VB name cannot hold a hyphen, so XmlEnum maps the text non-adverse to this member. Text
    ''' that matches no member, or differs in case, makes deserialization throw.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("non-adverse")>
    nonadverse
    adverse
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum angularType
    radians
    grads
    ''' <summary>
    ''' Reads and writes the text "decimal degrees", with its space. Only the label is mapped; no
    ''' angle conversion happens here.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("decimal degrees")>
    decimaldegrees
    <System.Xml.Serialization.XmlEnumAttribute("decimal dd.mm.ss")>
    decimalddmmss
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum beaconProtectionType
    cover
    <System.Xml.Serialization.XmlEnumAttribute("cover and box")>
    coverandbox
    <System.Xml.Serialization.XmlEnumAttribute("fence enclosure")>
    fenceenclosure
    <System.Xml.Serialization.XmlEnumAttribute("marker post")>
    markerpost
    <System.Xml.Serialization.XmlEnumAttribute("no protection")>
    noprotection
    other
    quadripod
    unknown
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum beaconType
    cairn
    chimney
    <System.Xml.Serialization.XmlEnumAttribute("large quadripod")>
    largequadripod
    lighthouse
    <System.Xml.Serialization.XmlEnumAttribute("marine beacon")>
    marinebeacon
    mast
    <System.Xml.Serialization.XmlEnumAttribute("mast with targets")>
    mastwithtargets
    <System.Xml.Serialization.XmlEnumAttribute("no beacon")>
    nobeacon
    other
    pillar
    post
    <System.Xml.Serialization.XmlEnumAttribute("small quadripod")>
    smallquadripod
    tower
    tripod
    unknown
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum GPSSolutionFrequencyEnum

    ''' <summary>
    ''' As the first member, Unknown has value 0, so a field of this type that is never set reads as
    ''' Unknown.
    ''' </summary>
    Unknown

    L1

    L2

    ''' <summary>
    ''' The XML text keeps the space, as in "L2 Squared"; the text L2Squared would not deserialize
    ''' to this member.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("L2 Squared")>
    L2Squared

    <System.Xml.Serialization.XmlEnumAttribute("Wide Lane")>
    WideLane

    <System.Xml.Serialization.XmlEnumAttribute("Narrow Lane")>
    NarrowLane

    <System.Xml.Serialization.XmlEnumAttribute("Iono Free")>
    IonoFree
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum GPSSolutionTypeEnum

    ''' <summary>
    ''' Unknown is value 0 here too, so it is the default of an unset field.
    ''' </summary>
    Unknown

    Code

    Float

    Fixed

    <System.Xml.Serialization.XmlEnumAttribute("Network Float")>
    NetworkFloat

    <System.Xml.Serialization.XmlEnumAttribute("Network Fixed")>
    NetworkFixed

    <System.Xml.Serialization.XmlEnumAttribute("WAAS Float")>
    WAASFloat

    <System.Xml.Serialization.XmlEnumAttribute("WAAS Fixed")>
    WAASFixed
  End Enum

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
   System.SerializableAttribute(),
   System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
  Public Enum DTMAttributeType

    determinebyfeature

    donotinclude

    spot

    spotandbreak

    ''' <summary>
    ''' The brackets don't change the serialized text, which stays void.
    ''' </summary>
    [void]

    drapevoid

    breakvoid

    island

    boundary

    contour

    ''' <summary>
    ''' This is lowercase feature, unlike Feature in the choice enums. Matching is case-sensitive,
    ''' so the XML text must be lowercase.
    ''' </summary>
    feature

    ground

    xsection

    user
  End Enum

End Namespace
