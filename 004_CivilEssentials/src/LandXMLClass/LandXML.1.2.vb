' Maps the value lists of the LandXML 1.2 schema onto .NET enumerations, so XmlSerializer can turn
' attribute text in a LandXML document into typed values and back. Each enum is placed in the
' LandXML-1.2 XML namespace. Members carrying XmlEnum are read and written by that attribute's
' text; all other members use their own identifier, matched exactly, including case. No member has
' an explicit value, so each member's integer is its zero-based position, and an unset field of
' any of these types holds the first member. Option Strict Off lets implicit narrowing
' conversions, such as from one enum type to another, compile anywhere in this file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization
Imports System.IO

Namespace LandXMLClass

    ''' <summary>
    ''' Serializable allows runtime serialization and XmlType places the type in the LandXML-1.2
    ''' namespace; every enum in this file carries these same attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum breakLineType
        ''' <summary>
        ''' standard sits at position 0, so an unset breakLineType holds standard; matching is
        ''' case-sensitive, so the text Standard raises an error on read while standard reads as 0.
        ''' </summary>
        standard
        wall
        proximity
        nondestructive
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum bridgeProjectType

        ''' <summary>
        ''' The brackets only escape the New keyword; the member is still named new, and that is the
        ''' text written to and expected in the XML.
        ''' </summary>
        [new]

        ''' <summary>
        ''' Position matters only for integer use: existing is 1 here, 0 in
        ''' intersectionConstructionType, 6 in parcelStateType and 2 in stateType, while its XML
        ''' text is existing in all four.
        ''' </summary>
        existing
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum clockwise

        ''' <summary>
        ''' cw is 0 and ccw is 1, so a field of this type that is never assigned carries cw.
        ''' </summary>
        cw

        ccw
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum cornerType

        ''' <summary>
        ''' unknown is the only member, so it is the only text this type accepts on read and the
        ''' only value it can hold; curbType below has the same single member.
        ''' </summary>
        unknown
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum crashIntersectionRelation

        unknown

        ''' <summary>
        ''' Hyphens cannot appear in identifiers, so XmlEnum holds the XML spelling:
        ''' non-intersection-related reads into nonintersectionrelated, and that member is written
        ''' back with its hyphens.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("non-intersection-related")>
        nonintersectionrelated

        ''' <summary>
        ''' The unhyphenated form intersectionrelated is rejected on read, because only the XmlEnum
        ''' text is recognised for a member that has one.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("intersection-related")>
        intersectionrelated
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum crashSeverityType

        fatal

        <System.Xml.Serialization.XmlEnumAttribute("nonfatal ")>
        nonfatal

        <System.Xml.Serialization.XmlEnumAttribute("propery-damage-only")>
        properydamageonly
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum curbType

        unknown
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum curveType

        ''' <summary>
        ''' arc is 0 and chord is 1; both serialize by their lowercase identifiers.
        ''' </summary>
        arc

        chord
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum dataFormatType

        ''' <summary>
        ''' The XML text contains a space that the identifier cannot hold, so Offset Elevation maps
        ''' to OffsetElevation, and a document holding OffsetElevation without the space is
        ''' rejected.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Offset Elevation")>
        OffsetElevation

        <System.Xml.Serialization.XmlEnumAttribute("Slope Distance")>
        SlopeDistance
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum ditchBottomShape

        ''' <summary>
        ''' The text true-V keeps its uppercase V, and matching is exact, so true-v would not map to
        ''' trueV.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("true-V")>
        trueV

        <System.Xml.Serialization.XmlEnumAttribute("rounded-V")>
        roundedV

        <System.Xml.Serialization.XmlEnumAttribute("rounded-trapezoidal")>
        roundedtrapezoidal

        <System.Xml.Serialization.XmlEnumAttribute("flat-trapezoidal")>
        flattrapezoidal
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum elevationType

        ''' <summary>
        ''' The units here are meter, kilometer, feet and miles at 0 through 3; these plurals are
        ''' the only accepted text, so foot, which impLinear and its siblings use, is not valid for
        ''' this type.
        ''' </summary>
        meter

        kilometer

        feet

        miles
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum functionalClassType

        ''' <summary>
        ''' arterial, collector and local sit at 0, 1 and 2; only collector has an XmlEnum override,
        ''' so its written text comes from that attribute rather than its identifier.
        ''' </summary>
        arterial

        <System.Xml.Serialization.XmlEnumAttribute("collector ")>
        collector

        local
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impArea

        ''' <summary>
        ''' Case is part of the match: squareFoot is accepted, but squarefoot and SquareFoot are
        ''' not.
        ''' </summary>
        acre

        squareFoot

        squareInch

        squareMiles
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impDiameter

        ''' <summary>
        ''' foot, USSurveyFoot and inch hold positions 0, 1 and 2 here and in impHeight and
        ''' impWidth, so an integer-based conversion between those three types keeps the same unit.
        ''' </summary>
        foot

        USSurveyFoot

        inch
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impFlow

        ''' <summary>
        ''' Underscores are legal in identifiers, so members such as US_gallonPerDay need no
        ''' XmlEnum, and the underscore appears in the XML text as well.
        ''' </summary>
        US_gallonPerDay

        IMP_gallonPerDay

        cubicFeetDay

        US_gallonPerMinute

        IMP_gallonPerMinute

        acreFeetDay

        cubicFeetSecond
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impHeight

        foot

        USSurveyFoot

        inch
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impLinear

        foot

        USSurveyFoot

        inch

        ''' <summary>
        ''' mile at 3 has no counterpart in impDiameter, so converting impLinear.mile to impDiameter
        ''' by integer yields 3, a value that type does not define and the serializer cannot write.
        ''' </summary>
        mile
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impPressure

        ''' <summary>
        ''' inchHG and inHG are distinct members at 0 and 1; each is accepted on read and written
        ''' back as itself, so a document's spelling round-trips unchanged.
        ''' </summary>
        inchHG
        inHG
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impTemperature

        ''' <summary>
        ''' kelvin is 1 both here and in metTemperature, yet the two are distinct types, so moving a
        ''' value between them always takes a conversion.
        ''' </summary>
        fahrenheit

        kelvin
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impVelocity

        feetPerSecond

        milesPerHour
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impVolume

        ''' <summary>
        ''' US_gallon and IMP_gallon keep their prefixes in the XML text; cubicFeet, cubicYard and
        ''' acreFeet follow at 3, 4 and 5.
        ''' </summary>
        US_gallon

        IMP_gallon

        cubicInch

        cubicFeet

        cubicYard

        acreFeet
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum impWidth

        foot

        USSurveyFoot

        inch
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum inOut

        ''' <summary>
        ''' in is bracketed only as a keyword escape, so its XML text is in; both is 2.
        ''' </summary>
        [in]

        out
        both
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum intersectionConstructionType

        existing

        improvement

        ''' <summary>
        ''' new is 2 here against 0 in bridgeProjectType, so the same text maps to a different
        ''' integer depending on the target type.
        ''' </summary>
        [new]
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum laneTaperType

        ''' <summary>
        ''' Each XmlEnum supplies hyphenated text: straight-line reads into straightline at 0, and
        ''' asymmetrical-reverse-curve into asymmetricalreversecurve at 3.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("straight-line")>
        straightline

        <System.Xml.Serialization.XmlEnumAttribute("partial-tangent")>
        partialtangent

        <System.Xml.Serialization.XmlEnumAttribute("symmetrical-reverse-curve")>
        symmetricalreversecurve

        <System.Xml.Serialization.XmlEnumAttribute("asymmetrical-reverse-curve")>
        asymmetricalreversecurve
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum latLongAngularType

        ''' <summary>
        ''' radians and grads serialize by identifier, while the two decimal forms come from XmlEnum
        ''' text containing spaces.
        ''' </summary>
        radians

        grads

        <System.Xml.Serialization.XmlEnumAttribute("decimal degrees")>
        decimaldegrees

        ''' <summary>
        ''' The dots and space in decimal dd.mm.ss cannot be part of an identifier, so the member
        ''' drops them; only the full attribute text is accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("decimal dd.mm.ss")>
        decimalddmmss
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum maneuverType

        ''' <summary>
        ''' The leading capitals A and C are part of the matched text, so a-stop-on-rural-road is
        ''' rejected.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("A-stop-on-rural-road")>
        Astoponruralroad

        <System.Xml.Serialization.XmlEnumAttribute("C-speed-path-direction-change-on-rural-road")>
        Cspeedpathdirectionchangeonruralroad
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metArea

        ''' <summary>
        ''' hectare is the default at 0; the rest are not ordered by size, with squareMeter at 1,
        ''' squareMillimeter at 2 and squareCentimeter at 3.
        ''' </summary>
        hectare

        squareMeter

        squareMillimeter

        squareCentimeter
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metDiameter

        ''' <summary>
        ''' metDiameter, metHeight, metLinear and metWidth all list millimeter, centimeter, meter
        ''' and kilometer at 0 to 3, so integer conversions among them keep the unit.
        ''' </summary>
        millimeter

        centimeter

        meter

        kilometer
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metFlow

        ''' <summary>
        ''' cubicMeterSecond is 0, so an unset metFlow holds it.
        ''' </summary>
        cubicMeterSecond

        literPerSecond

        literPerMinute
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metHeight

        millimeter

        centimeter

        meter

        kilometer
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metLinear

        millimeter

        centimeter

        meter

        kilometer
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metPressure

        ''' <summary>
        ''' HPA must appear in uppercase; mmHG and millimeterHG are separate members at 2 and 3, and
        ''' each is written back with its own spelling.
        ''' </summary>
        HPA

        milliBars

        mmHG

        millimeterHG
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metTemperature

        celsius

        kelvin
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metVelocity

        metersPerSecond

        kilometersPerHour
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metVolume

        cubicMeter

        liter

        hectareMeter
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum metWidth

        millimeter

        centimeter

        meter

        kilometer
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum monumentCategory

        ''' <summary>
        ''' benchmark through rural use their identifiers; the two traverse categories come from
        ''' XmlEnum text with spaces.
        ''' </summary>
        benchmark

        central

        reference

        rural

        <System.Xml.Serialization.XmlEnumAttribute("standard traverse")>
        standardtraverse

        <System.Xml.Serialization.XmlEnumAttribute("urban standard traverse")>
        urbanstandardtraverse
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum observationStatusType

        ''' <summary>
        ''' modified is 0 and deleted is 1, so an unset status holds modified.
        ''' </summary>
        modified

        deleted
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum parcelStateType

        ''' <summary>
        ''' Eight states run from affected at 0 to adjoining at 7, with proposed at 5 and existing
        ''' at 6.
        ''' </summary>
        affected

        created

        encroached

        extinguished

        referenced
        proposed

        existing

        adjoining
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum pipeNetworkType

        ''' <summary>
        ''' other closes the list at 3.
        ''' </summary>
        sanitary

        storm

        water

        other
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum pointGeometryType

        point

        curve
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum purposeType

        ''' <summary>
        ''' Fourteen purposes run from normal at 0 to asbuilt at 13; all serialize by identifier, so
        ''' camelCase entries such as levelLoop must keep their case in the XML.
        ''' </summary>
        normal

        check

        backsight

        foresight

        traverse

        sideshot

        resection

        levelLoop

        digitalLevel

        remoteElevation

        recipricalObservation

        topo

        cutSheets

        asbuilt
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum roadSignType

        ''' <summary>
        ''' Only recreation-cultural needs XmlEnum; the other six serialize by identifier, camel
        ''' case included, as with specificService and emergencyManagement.
        ''' </summary>
        regulatory

        guide

        warning

        specificService

        tourist

        <System.Xml.Serialization.XmlEnumAttribute("recreation-cultural")>
        recreationcultural

        emergencyManagement
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum roadTerrainType

        ''' <summary>
        ''' flat, rolling and mountainous sit at 0, 1 and 2.
        ''' </summary>
        flat

        rolling

        mountainous
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum sideofRoadType

        ''' <summary>
        ''' right is 0 and left is 1 here, the reverse of turnLaneType, so converting between the
        ''' two by integer turns right into left.
        ''' </summary>
        right

        left

        both
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum spiralType

        ''' <summary>
        ''' Sixteen spiral forms run from biquadratic at 0, with clothoid at 2, to weinerBogen at
        ''' 15; inserting a member shifts the integers after it but leaves every XML text unchanged.
        ''' </summary>
        biquadratic

        bloss

        clothoid

        cosine

        cubic

        sinusoid

        revBiquadratic

        revBloss

        revCosine

        revSinusoid

        sineHalfWave

        biquadraticParabola

        cubicParabola

        japaneseCubic

        radioid

        weinerBogen
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum stateType

        ''' <summary>
        ''' abandoned, destroyed, existing and proposed sit at 0 to 3.
        ''' </summary>
        abandoned

        destroyed

        existing

        proposed
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum stationIncrementDirectionType

        ''' <summary>
        ''' increasing is 0, so an unset direction holds increasing.
        ''' </summary>
        increasing

        decreasing
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum surfBndType

        outer

        ''' <summary>
        ''' The brackets around void only escape the identifier; the XML text is void, at 1 between
        ''' outer and island.
        ''' </summary>
        [void]

        island
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum surfTypeEnum

        ''' <summary>
        ''' TIN is uppercase and must be written that way in the XML.
        ''' </summary>
        TIN

        grid
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum surfVolCMethodType

        ''' <summary>
        ''' grid is 0 here but 1 in surfTypeEnum.
        ''' </summary>
        grid

        composite
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum survPntType

        monument

        control

        sideshot

        boundary

        ''' <summary>
        ''' natural boundary maps to naturalboundary at 4; the other seven members use their
        ''' identifiers.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("natural boundary")>
        naturalboundary

        traverse

        reference

        administrative

    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum surveyRoleType

        measured

        ''' <summary>
        ''' Five of the seven roles use XmlEnum because their texts contain spaces; for example, to
        ''' stake out reads into tostakeout at 1.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("to stake out")>
        tostakeout

        <System.Xml.Serialization.XmlEnumAttribute("staked out")>
        stakedout

        calculated

        <System.Xml.Serialization.XmlEnumAttribute("assistance point")>
        assistancepoint

        <System.Xml.Serialization.XmlEnumAttribute("user entered point")>
        userenteredpoint

        <System.Xml.Serialization.XmlEnumAttribute("control point")>
        controlpoint
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum surveyType

        ''' <summary>
        ''' compiled, computed and surveyed sit at 0, 1 and 2.
        ''' </summary>
        compiled

        computed

        surveyed
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum trafficControlPosition

        side

        overhead
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum trafficControlType

        ''' <summary>
        ''' none is 0, so an unset control type holds none; stop and yield are bracketed only as
        ''' identifier escapes and serialize as stop and yield.
        ''' </summary>
        none

        signal

        [stop]

        [yield]
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum trafficTurnRestriction

        ''' <summary>
        ''' none is 0; the hyphenated restrictions come from XmlEnum text.
        ''' </summary>
        none

        <System.Xml.Serialization.XmlEnumAttribute("no-left-turn")>
        noleftturn

        <System.Xml.Serialization.XmlEnumAttribute("no-right-turn")>
        norightturn

        <System.Xml.Serialization.XmlEnumAttribute("no-U-turn ")>
        noUturn

        <System.Xml.Serialization.XmlEnumAttribute("no-turn ")>
        noturn
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum turnLaneType

        ''' <summary>
        ''' left is 0 and right is 1, the opposite of sideofRoadType.
        ''' </summary>
        left

        right
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum xsVolCalcMethodType

        ''' <summary>
        ''' The PascalCase identifiers are the XML text, so averageendarea would be rejected.
        ''' </summary>
        AverageEndArea

        Prismoidal
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneCategoryType

        ''' <summary>
        ''' Fourteen of the nineteen categories carry XmlEnum text with spaces, and the mixed case
        ''' inside road foreSlope and road backSlope is part of the exact match.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("road surface")>
        roadsurface

        <System.Xml.Serialization.XmlEnumAttribute("road subsurface")>
        roadsubsurface

        <System.Xml.Serialization.XmlEnumAttribute("road shoulder")>
        roadshoulder

        <System.Xml.Serialization.XmlEnumAttribute("road foreSlope")>
        roadforeSlope

        <System.Xml.Serialization.XmlEnumAttribute("road backSlope")>
        roadbackSlope

        <System.Xml.Serialization.XmlEnumAttribute("road curb-gutter")>
        roadcurbgutter

        <System.Xml.Serialization.XmlEnumAttribute("bridge surface")>
        bridgesurface

        <System.Xml.Serialization.XmlEnumAttribute("bridge body")>
        bridgebody

        ''' <summary>
        ''' sidewalk, ground, ditch, wall and channel need no override and serialize by identifier.
        ''' </summary>
        sidewalk

        ground

        ditch

        wall

        channel

        <System.Xml.Serialization.XmlEnumAttribute("bike facilities")>
        bikefacilities

        <System.Xml.Serialization.XmlEnumAttribute("obstruction offset")>
        obstructionoffset

        <System.Xml.Serialization.XmlEnumAttribute("longitudinal barrier")>
        longitudinalbarrier

        <System.Xml.Serialization.XmlEnumAttribute("sound barrier")>
        soundbarrier

        <System.Xml.Serialization.XmlEnumAttribute("bridge abutment")>
        bridgeabutment

        <System.Xml.Serialization.XmlEnumAttribute("vertical pillar")>
        verticalpillar
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneHingeType

        ''' <summary>
        ''' center is 0; left edge and right edge map through XmlEnum to leftedge and rightedge.
        ''' </summary>
        center

        <System.Xml.Serialization.XmlEnumAttribute("left edge")>
        leftedge

        <System.Xml.Serialization.XmlEnumAttribute("right edge")>
        rightedge
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneMaterialType

        ''' <summary>
        ''' The three pavement grades map from hyphenated text at 0 to 2; other ends the list at 14.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("pavement-high-type")>
        pavementhightype

        <System.Xml.Serialization.XmlEnumAttribute("pavement-intermediate-type")>
        pavementintermediatetype

        <System.Xml.Serialization.XmlEnumAttribute("pavement-low-type")>
        pavementlowtype

        soil

        concrete

        stone

        riprap

        turf

        gravel

        paved

        metal

        ''' <summary>
        ''' metal grate, with its space, maps to metalgrate at 11.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("metal grate")>
        metalgrate

        composite

        timber

        other
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneOffsetType

        ''' <summary>
        ''' centerline is 0 and zone is 1.
        ''' </summary>
        centerline

        zone
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zonePlacementType

        ''' <summary>
        ''' dependent is 0, so an unset placement holds dependent.
        ''' </summary>
        dependent

        independent
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneSurfaceType

        ''' <summary>
        ''' finalSurface keeps its camel case in the XML.
        ''' </summary>
        finalSurface

        subgrade
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneTransitionType

        ''' <summary>
        ''' parallel is 0 and linear is 1.
        ''' </summary>
        parallel

        linear
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Enum zoneVertType

        ''' <summary>
        ''' slope is 0; vertical distance maps to verticaldistance at 1.
        ''' </summary>
        slope

        <System.Xml.Serialization.XmlEnumAttribute("vertical distance")>
        verticaldistance
    End Enum

End Namespace
