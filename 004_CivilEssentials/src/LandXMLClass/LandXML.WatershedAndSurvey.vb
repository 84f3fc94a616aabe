' Holds the LandXML 1.2 watershed, surface-volume and survey elements as plain data classes that
' XmlSerializer maps to and from XML through their attributes; none of them holds logic beyond
' storing what is assigned. A Survey contains one SurveyHeader, one Equipment and an ordered mixed
' list of observation items. The header's own mixed list can carry AdministrativeDate and
' SurveyorCertificate objects. Watershed owns Outlet and Feature children, and SurfVolumes owns
' SurfVolume entries. Every optional value-type attribute has a companion Specified flag that the
' caller must set to True, or the serializer leaves the attribute out.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace LandXMLClass
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Watershed
        
        ''' <summary>
        ''' Watershed keeps one boundary point list as raw text in whichever of two choice elements
        ''' ItemElementName names, plus repeated Outlet and Feature children and name, area and desc
        ''' attributes.
        ''' </summary>
        Private itemField As String
        
        ''' <summary>
        ''' Discriminator for itemField. Both choice elements carry String, so the element name
        ''' cannot be inferred from the value's type and has to be stored here.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType2
        
        ''' <summary>
        ''' Nothing writes no Outlet elements, and so does an empty array. After a read with no
        ''' Outlet children the field stays Nothing, not an empty array, so callers should test for
        ''' Nothing before looping.
        ''' </summary>
        Private outletField() As Outlet
        
        Private featureField() As Feature
        
        Private nameField As String
        
        ''' <summary>
        ''' Holds 0 until assigned. Because 0 is also a legal area, the reader cannot tell "absent"
        ''' from "zero" by this field alone, which is why areaFieldSpecified exists.
        ''' </summary>
        Private areaField As Double
        
        ''' <summary>
        ''' True only when the area attribute should appear on write, or did appear on read.
        ''' </summary>
        Private areaFieldSpecified As Boolean
        
        Private descField As String
        
        ''' <summary>
        ''' On write the serializer emits this string under the element named by ItemElementName,
        ''' either PntList2D or PntList3D. On read it fills this string and sets ItemElementName
        ''' from the element it met. Assign both together, because the text format is not checked
        ''' against the chosen name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("PntList3D", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the discriminator out of the XML as its own node. Its only effect is to
        ''' choose the element name used for Item.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType2
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType2)
                Me.itemElementNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each array entry becomes one Outlet element directly under Watershed, with no wrapper
        ''' element, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Outlet")>  _
        Public Property Outlet() As Outlet()
            Get
                Return Me.outletField
            End Get
            Set(ByVal value As Outlet())
                Me.outletField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as repeated Feature children after the Outlet elements, since XmlSerializer
        ''' emits members in declaration order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing name leaves the attribute off, while an empty string writes name="" on write.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when areaSpecified is True. For example, setting area to 12.5 but leaving
        ''' areaSpecified False drops the attribute, and setting areaSpecified True with area left
        ''' at 0 writes area="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property area() As Double
            Get
                Return Me.areaField
            End Get
            Set(ByVal value As Double)
                Me.areaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer finds this member by the area + "Specified" naming pattern. It reads it to
        ''' decide whether to write area, and sets it to True on read when the attribute is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property areaSpecified() As Boolean
            Get
                Return Me.areaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.areaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Free text. It is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Outlet
        Inherits PointType3dReq
        
        ''' <summary>
        ''' Outlet adds the refWS attribute and raw text content to the members it inherits from
        ''' PointType3dReq. Nothing in this class resolves refWS against any Watershed name, so it
        ''' is stored exactly as given.
        ''' </summary>
        Private refWSField As String
        
        ''' <summary>
        ''' Text nodes of the Outlet element are stored as separate strings rather than one joined
        ''' value.
        ''' </summary>
        Private text1Field() As String
        
        ''' <summary>
        ''' It is a plain string attribute. The serializer does no lookup or validation on it, and
        ''' it is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property refWS() As String
            Get
                Return Me.refWSField
            End Get
            Set(ByVal value As String)
                Me.refWSField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText gathers the character data directly inside the Outlet element into this array on
        ''' read and writes each entry back as text on write. Nothing writes no text.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text1() As String()
            Get
                Return Me.text1Field
            End Get
            Set(ByVal value As String())
                Me.text1Field = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class SurfVolumes
        
        ''' <summary>
        ''' SurfVolumes groups SurfVolume results with optional Feature children and desc, name and
        ''' calculation-method attributes.
        ''' </summary>
        Private surfVolumeField() As SurfVolume
        
        Private featureField() As Feature
        
        Private descField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' Has no Specified companion, so the attribute is always written. If it is never assigned,
        ''' it goes out as the enum's zero-valued member rather than being omitted.
        ''' </summary>
        Private surfVolCalcMethodField As surfVolCMethodType
        
        ''' <summary>
        ''' Each entry becomes a SurfVolume child in array order. Nothing or an empty array writes
        ''' none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("SurfVolume")>  _
        Public Property SurfVolume() As SurfVolume()
            Get
                Return Me.surfVolumeField
            End Get
            Set(ByVal value As SurfVolume())
                Me.surfVolumeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written after the SurfVolume children, in the order members are declared.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Omitted on write when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always serialized, even when never set, because no surfVolCalcMethodSpecified member
        ''' exists for the serializer to consult. On read, a value outside the enum makes
        ''' deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surfVolCalcMethod() As surfVolCMethodType
            Get
                Return Me.surfVolCalcMethodField
            End Get
            Set(ByVal value As surfVolCMethodType)
                Me.surfVolCalcMethodField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class SurfVolume
        
        ''' <summary>
        ''' SurfVolume records one surface comparison: the names of the base and compare surfaces
        ''' plus cut, fill and total volumes, stored as given.
        ''' </summary>
        Private featureField() As Feature
        
        ''' <summary>
        ''' Holds a surface name as plain text. No object reference is resolved here.
        ''' </summary>
        Private surfBaseField As String
        
        ''' <summary>
        ''' Like surfBaseField, it holds only the name string of the second surface.
        ''' </summary>
        Private surfCompareField As String
        
        ''' <summary>
        ''' The three volume doubles have no Specified flags, so each is always written. An unset
        ''' volume appears as 0 in the output.
        ''' </summary>
        Private volCutField As Double
        
        Private volFillField As Double
        
        ''' <summary>
        ''' Stored independently. Nothing in this class derives it from volCut or volFill or checks
        ''' it against them.
        ''' </summary>
        Private volTotalField As Double
        
        Private descField As String
        
        Private nameField As String
        
        <System.Xml.Serialization.XmlElementAttribute("Feature")>  _
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Omitted on write when Nothing. Renaming a surface elsewhere does not update this string.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surfBase() As String
            Get
                Return Me.surfBaseField
            End Get
            Set(ByVal value As String)
                Me.surfBaseField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surfCompare() As String
            Get
                Return Me.surfCompareField
            End Get
            Set(ByVal value As String)
                Me.surfCompareField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written. For example, a new SurfVolume with only volFill set to 40 still writes
        ''' volCut="0" and volTotal="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property volCut() As Double
            Get
                Return Me.volCutField
            End Get
            Set(ByVal value As Double)
                Me.volCutField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property volFill() As Double
            Get
                Return Me.volFillField
            End Get
            Set(ByVal value As Double)
                Me.volFillField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting volCut and volFill does not change this value. A caller that wants a total has
        ''' to assign it explicitly.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property volTotal() As Double
            Get
                Return Me.volTotalField
            End Get
            Set(ByVal value As Double)
                Me.volTotalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Survey
        
        ''' <summary>
        ''' Survey is the container for one field survey. It holds a header, an equipment
        ''' description, an ordered mixed list of setups and observations, and optional date, time,
        ''' state and accuracy attributes.
        ''' </summary>
        Private surveyHeaderField As SurveyHeader
        
        Private equipmentField As Equipment
        
        ''' <summary>
        ''' Object array because the element list mixes twelve unrelated types. The runtime type of
        ''' each entry selects its element name.
        ''' </summary>
        Private itemsField() As Object
        
        Private descField As String
        
        ''' <summary>
        ''' Its Date default of year 1 is never written unless dateFieldSpecified is True.
        ''' </summary>
        Private dateField As Date
        
        Private dateFieldSpecified As Boolean
        
        Private startTimeField As Date
        
        ''' <summary>
        ''' Paired with startTimeField so that an unset start time does not appear in the output.
        ''' </summary>
        Private startTimeFieldSpecified As Boolean
        
        Private endTimeField As Date
        
        Private endTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' An enum attribute that is written only when stateFieldSpecified is True.
        ''' </summary>
        Private stateField As stateType
        
        Private stateFieldSpecified As Boolean
        
        ''' <summary>
        ''' Both accuracy fields are raw strings. No numeric parsing or unit handling happens here.
        ''' </summary>
        Private horizontalAccuracyField As String
        
        Private verticalAccuracyField As String
        
        ''' <summary>
        ''' Without an XmlElement attribute, the element name defaults to the property name
        ''' SurveyHeader. Nothing omits the element.
        ''' </summary>
        Public Property SurveyHeader() As SurveyHeader
            Get
                Return Me.surveyHeaderField
            End Get
            Set(ByVal value As SurveyHeader)
                Me.surveyHeaderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as an Equipment element using the property name. It is omitted when Nothing.
        ''' </summary>
        Public Property Equipment() As Equipment
            Get
                Return Me.equipmentField
            End Get
            Set(ByVal value As Equipment)
                Me.equipmentField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer picks the element name from each entry's runtime type. For example,
        ''' {CgPoints, InstrumentSetup} writes a CgPoints element, then an InstrumentSetup element,
        ''' in array order, and reading restores that order. An entry whose type is not one of the
        ''' twelve listed makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CgPoints", GetType(CgPoints)),  _
         System.Xml.Serialization.XmlElementAttribute("ControlChecks", GetType(ControlChecks)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),  _
         System.Xml.Serialization.XmlElementAttribute("GPSPosition", GetType(GPSPosition)),  _
         System.Xml.Serialization.XmlElementAttribute("GPSSetup", GetType(GPSSetup)),  _
         System.Xml.Serialization.XmlElementAttribute("GPSVector", GetType(GPSVector)),  _
         System.Xml.Serialization.XmlElementAttribute("InstrumentSetup", GetType(InstrumentSetup)),  _
         System.Xml.Serialization.XmlElementAttribute("LaserSetup", GetType(LaserSetup)),  _
         System.Xml.Serialization.XmlElementAttribute("ObservationGroup", GetType(ObservationGroup)),  _
         System.Xml.Serialization.XmlElementAttribute("SurveyMonument", GetType(SurveyMonument)),  _
         System.Xml.Serialization.XmlElementAttribute("TargetSetup", GetType(TargetSetup))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "date" writes only the calendar date. A value holding 14:30 on some day is
        ''' written as that day alone and reads back at midnight. Brackets are needed because Date
        ''' is a Visual Basic keyword.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property [date]() As Date
            Get
                Return Me.dateField
            End Get
            Set(ByVal value As Date)
                Me.dateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must be True for the date attribute to be written. On read it is set True only when the
        ''' attribute exists.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dateFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Has no DataType, so it is written as a full date-time, unlike the date attribute above.
        ''' The time of day survives a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property startTime() As Date
            Get
                Return Me.startTimeField
            End Get
            Set(ByVal value As Date)
                Me.startTimeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Leave this False to omit startTime. Setting startTime alone is not enough.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property startTimeSpecified() As Boolean
            Get
                Return Me.startTimeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.startTimeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing compares it with startTime, so an endTime earlier than startTime is stored and
        ''' written unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endTime() As Date
            Get
                Return Me.endTimeField
            End Get
            Set(ByVal value As Date)
                Me.endTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endTimeSpecified() As Boolean
            Get
                Return Me.endTimeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endTimeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' An enum attribute. A value missing from stateType makes reading fail, and it is written
        ''' only when stateSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' On read, an absent state attribute leaves this False and state at the enum's zero
        ''' member.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as text, so whatever format the source used, such as units or suffixes, is passed
        ''' through untouched.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property horizontalAccuracy() As String
            Get
                Return Me.horizontalAccuracyField
            End Get
            Set(ByVal value As String)
                Me.horizontalAccuracyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property verticalAccuracy() As String
            Get
                Return Me.verticalAccuracyField
            End Get
            Set(ByVal value As String)
                Me.verticalAccuracyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class SurveyHeader
        
        ''' <summary>
        ''' SurveyHeader holds the survey's descriptive metadata. It has a mixed child list, raw
        ''' text content, and many optional attributes covering people, jurisdiction, corrections
        ''' and scale factors, each value-type one gated by its own Specified flag.
        ''' </summary>
        Private itemsField() As Object
        
        ''' <summary>
        ''' Because elements go to itemsField and text goes to this array, the interleaving of text
        ''' and child elements in the source is not kept by these members.
        ''' </summary>
        Private textField() As String
        
        Private nameField As String
        
        Private descField As String
        
        ''' <summary>
        ''' Separate from surveyPurposeField: this is an enum attribute gated by
        ''' purposeFieldSpecified, while that one is a free-text attribute. The two can be set
        ''' independently and can disagree.
        ''' </summary>
        Private purposeField As purposeType
        
        Private purposeFieldSpecified As Boolean
        
        Private startTimeField As Date
        
        Private startTimeFieldSpecified As Boolean
        
        Private endTimeField As Date
        
        Private endTimeFieldSpecified As Boolean
        
        Private surveyorField As String
        
        Private surveyorFirmField As String
        
        Private surveyorReferenceField As String
        
        Private surveyorRegistrationField As String
        
        Private surveyPurposeField As String
        
        ''' <summary>
        ''' The enum is written only when typeFieldSpecified is True, so a default value never leaks
        ''' into output by accident.
        ''' </summary>
        Private typeField As surveyType
        
        Private typeFieldSpecified As Boolean
        
        Private classField As String
        
        Private countyField As String
        
        ''' <summary>
        ''' A Boolean with a Specified flag allows three states: absent, "false" and "true". Without
        ''' the flag, False and absent would look the same.
        ''' </summary>
        Private applyAtmosphericCorrectionField As Boolean
        
        Private applyAtmosphericCorrectionFieldSpecified As Boolean
        
        ''' <summary>
        ''' Pressure and temperature are stored as given. Nothing here applies them as a correction
        ''' or ties them to applyAtmosphericCorrectionField.
        ''' </summary>
        Private pressureField As Double
        
        Private pressureFieldSpecified As Boolean
        
        Private temperatureField As Double
        
        Private temperatureFieldSpecified As Boolean
        
        Private applySeaLevelCorrectionField As Boolean
        
        Private applySeaLevelCorrectionFieldSpecified As Boolean
        
        ''' <summary>
        ''' scaleFactor, seaLevelCorrectionFactor and combinedFactor are three independent doubles.
        ''' Nothing computes the combined value from the other two.
        ''' </summary>
        Private scaleFactorField As Double
        
        Private scaleFactorFieldSpecified As Boolean
        
        Private seaLevelCorrectionFactorField As Double
        
        Private seaLevelCorrectionFactorFieldSpecified As Boolean
        
        Private combinedFactorField As Double
        
        Private combinedFactorFieldSpecified As Boolean
        
        Private jurisdictionField As String
        
        ''' <summary>
        ''' Written as date only, like Survey.date, so any time part is dropped on write.
        ''' </summary>
        Private submissionDateField As Date
        
        Private submissionDateFieldSpecified As Boolean
        
        Private documentStatusField As String
        
        Private surveyFormatField As String
        
        Private surveyStatusField As String
        
        ''' <summary>
        ''' A value-type Integer, so 0 is indistinguishable from unset without
        ''' communityTitleSchemeNoFieldSpecified.
        ''' </summary>
        Private communityTitleSchemeNoField As Integer
        
        Private communityTitleSchemeNoFieldSpecified As Boolean
        
        Private communityTitleSchemeNameField As String
        
        ''' <summary>
        ''' Has the same absent, "false" or "true" handling as the other flagged Booleans in this
        ''' class.
        ''' </summary>
        Private fieldNoteFlagField As Boolean
        
        Private fieldNoteFlagFieldSpecified As Boolean
        
        Private fieldNoteReferenceField As String
        
        Private fieldReportField As String
        
        ''' <summary>
        ''' Element name and type map one to one, except that entries of type PointType are written
        ''' as MapPoint elements and MapPoint elements read back as PointType. Array order is
        ''' document order, and an entry of any unlisted type makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("AdministrativeArea", GetType(AdministrativeArea)),  _
         System.Xml.Serialization.XmlElementAttribute("AdministrativeDate", GetType(AdministrativeDate)),  _
         System.Xml.Serialization.XmlElementAttribute("Annotation", GetType(Annotation)),  _
         System.Xml.Serialization.XmlElementAttribute("CoordinateSystem", GetType(CoordinateSystem)),  _
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),  _
         System.Xml.Serialization.XmlElementAttribute("HeadOfPower", GetType(HeadOfPower)),  _
         System.Xml.Serialization.XmlElementAttribute("MapPoint", GetType(PointType)),  _
         System.Xml.Serialization.XmlElementAttribute("Personnel", GetType(Personnel)),  _
         System.Xml.Serialization.XmlElementAttribute("PurposeOfSurvey", GetType(PurposeOfSurvey)),  _
         System.Xml.Serialization.XmlElementAttribute("SurveyorCertificate", GetType(SurveyorCertificate)),  _
         System.Xml.Serialization.XmlElementAttribute("Units", GetType(Units))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Holds character data that sits directly inside the SurveyHeader element. Nothing writes
        ''' no text.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when purposeSpecified is True. On read, an unknown value makes
        ''' deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property purpose() As purposeType
            Get
                Return Me.purposeField
            End Get
            Set(ByVal value As purposeType)
                Me.purposeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set to True on read when the purpose attribute was present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property purposeSpecified() As Boolean
            Get
                Return Me.purposeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.purposeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' A full date-time attribute, unlike the date-only submissionDate further down.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property startTime() As Date
            Get
                Return Me.startTimeField
            End Get
            Set(ByVal value As Date)
                Me.startTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property startTimeSpecified() As Boolean
            Get
                Return Me.startTimeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.startTimeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property endTime() As Date
            Get
                Return Me.endTimeField
            End Get
            Set(ByVal value As Date)
                Me.endTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property endTimeSpecified() As Boolean
            Get
                Return Me.endTimeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.endTimeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The surveyor-related strings are free text, each omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyor() As String
            Get
                Return Me.surveyorField
            End Get
            Set(ByVal value As String)
                Me.surveyorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyorFirm() As String
            Get
                Return Me.surveyorFirmField
            End Get
            Set(ByVal value As String)
                Me.surveyorFirmField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyorReference() As String
            Get
                Return Me.surveyorReferenceField
            End Get
            Set(ByVal value As String)
                Me.surveyorReferenceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyorRegistration() As String
            Get
                Return Me.surveyorRegistrationField
            End Get
            Set(ByVal value As String)
                Me.surveyorRegistrationField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An independent free-text attribute. It is not derived from or checked against purpose.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyPurpose() As String
            Get
                Return Me.surveyPurposeField
            End Get
            Set(ByVal value As String)
                Me.surveyPurposeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Writing the enum needs typeSpecified set to True as well.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As surveyType
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As surveyType)
                Me.typeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.typeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Brackets escape the Class keyword. The attribute name in XML is plain "class".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [class]() As String
            Get
                Return Me.classField
            End Get
            Set(ByVal value As String)
                Me.classField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property county() As String
            Get
                Return Me.countyField
            End Get
            Set(ByVal value As String)
                Me.countyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' For example, setting this to False with applyAtmosphericCorrectionSpecified True writes
        ''' applyAtmosphericCorrection="false", and leaving the flag False omits the attribute
        ''' whatever this holds.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property applyAtmosphericCorrection() As Boolean
            Get
                Return Me.applyAtmosphericCorrectionField
            End Get
            Set(ByVal value As Boolean)
                Me.applyAtmosphericCorrectionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property applyAtmosphericCorrectionSpecified() As Boolean
            Get
                Return Me.applyAtmosphericCorrectionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.applyAtmosphericCorrectionFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only with pressureSpecified True. It is a plain number with no unit conversion
        ''' here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pressure() As Double
            Get
                Return Me.pressureField
            End Get
            Set(ByVal value As Double)
                Me.pressureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pressureSpecified() As Boolean
            Get
                Return Me.pressureFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pressureFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gated by temperatureSpecified. For example, 0 with the flag False is omitted, while 0
        ''' with the flag True writes temperature="0".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property temperature() As Double
            Get
                Return Me.temperatureField
            End Get
            Set(ByVal value As Double)
                Me.temperatureField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property temperatureSpecified() As Boolean
            Get
                Return Me.temperatureFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.temperatureFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property applySeaLevelCorrection() As Boolean
            Get
                Return Me.applySeaLevelCorrectionField
            End Get
            Set(ByVal value As Boolean)
                Me.applySeaLevelCorrectionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property applySeaLevelCorrectionSpecified() As Boolean
            Get
                Return Me.applySeaLevelCorrectionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.applySeaLevelCorrectionFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as given and gated by scaleFactorSpecified. Changing it does not update
        ''' combinedFactor.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property scaleFactor() As Double
            Get
                Return Me.scaleFactorField
            End Get
            Set(ByVal value As Double)
                Me.scaleFactorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property scaleFactorSpecified() As Boolean
            Get
                Return Me.scaleFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.scaleFactorFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property seaLevelCorrectionFactor() As Double
            Get
                Return Me.seaLevelCorrectionFactorField
            End Get
            Set(ByVal value As Double)
                Me.seaLevelCorrectionFactorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property seaLevelCorrectionFactorSpecified() As Boolean
            Get
                Return Me.seaLevelCorrectionFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.seaLevelCorrectionFactorFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only with combinedFactorSpecified True. It is not recalculated when scaleFactor
        ''' or seaLevelCorrectionFactor change.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property combinedFactor() As Double
            Get
                Return Me.combinedFactorField
            End Get
            Set(ByVal value As Double)
                Me.combinedFactorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property combinedFactorSpecified() As Boolean
            Get
                Return Me.combinedFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.combinedFactorFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property jurisdiction() As String
            Get
                Return Me.jurisdictionField
            End Get
            Set(ByVal value As String)
                Me.jurisdictionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "date" keeps only the calendar day. submissionDateSpecified must be True for it
        ''' to appear.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property submissionDate() As Date
            Get
                Return Me.submissionDateField
            End Get
            Set(ByVal value As Date)
                Me.submissionDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property submissionDateSpecified() As Boolean
            Get
                Return Me.submissionDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.submissionDateFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property documentStatus() As String
            Get
                Return Me.documentStatusField
            End Get
            Set(ByVal value As String)
                Me.documentStatusField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyFormat() As String
            Get
                Return Me.surveyFormatField
            End Get
            Set(ByVal value As String)
                Me.surveyFormatField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property surveyStatus() As String
            Get
                Return Me.surveyStatusField
            End Get
            Set(ByVal value As String)
                Me.surveyStatusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' On read, a non-integer attribute value makes deserialization fail, and a valid value
        ''' also sets communityTitleSchemeNoSpecified to True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property communityTitleSchemeNo() As Integer
            Get
                Return Me.communityTitleSchemeNoField
            End Get
            Set(ByVal value As Integer)
                Me.communityTitleSchemeNoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property communityTitleSchemeNoSpecified() As Boolean
            Get
                Return Me.communityTitleSchemeNoFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.communityTitleSchemeNoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property communityTitleSchemeName() As String
            Get
                Return Me.communityTitleSchemeNameField
            End Get
            Set(ByVal value As String)
                Me.communityTitleSchemeNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when fieldNoteFlagSpecified is True. The serializer does not link it to
        ''' fieldNoteReference or to any FieldNote item.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fieldNoteFlag() As Boolean
            Get
                Return Me.fieldNoteFlagField
            End Get
            Set(ByVal value As Boolean)
                Me.fieldNoteFlagField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fieldNoteFlagSpecified() As Boolean
            Get
                Return Me.fieldNoteFlagFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.fieldNoteFlagFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Omitted when Nothing and independent of fieldNoteFlag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fieldNoteReference() As String
            Get
                Return Me.fieldNoteReferenceField
            End Get
            Set(ByVal value As String)
                Me.fieldNoteReferenceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fieldReport() As String
            Get
                Return Me.fieldReportField
            End Get
            Set(ByVal value As String)
                Me.fieldReportField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class AdministrativeDate
        
        ''' <summary>
        ''' AdministrativeDate pairs a free-text date kind with a date-only value. Since adminDate
        ''' has no Specified flag, it is always written.
        ''' </summary>
        Private adminDateTypeField As String
        
        ''' <summary>
        ''' Never omitted on write. An unassigned value goes out as the Date default, year 1.
        ''' </summary>
        Private adminDateField As Date
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property adminDateType() As String
            Get
                Return Me.adminDateTypeField
            End Get
            Set(ByVal value As String)
                Me.adminDateTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "date" writes just the day, so any time part set here is lost on a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property adminDate() As Date
            Get
                Return Me.adminDateField
            End Get
            Set(ByVal value As Date)
                Me.adminDateField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class SurveyorCertificate
        
        ''' <summary>
        ''' SurveyorCertificate carries certificate text and metadata as attributes. Its only
        ''' optional value-type field, surveyDate, is gated by surveyDateFieldSpecified.
        ''' </summary>
        Private nameField As String
        
        Private certificateTypeField As String
        
        ''' <summary>
        ''' The whole certificate text is held in one attribute string, not as element content.
        ''' </summary>
        Private textCertificateField As String
        
        ''' <summary>
        ''' It is written only when surveyDateFieldSpecified is True, so the year-1 default stays
        ''' out of the output.
        ''' </summary>
        Private surveyDateField As Date
        
        Private surveyDateFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property certificateType() As String
            Get
                Return Me.certificateTypeField
            End Get
            Set(ByVal value As String)
                Me.certificateTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property textCertificate() As String
            Get
                Return Me.textCertificateField
            End Get
            Set(ByVal value As String)
                Me.textCertificateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A date-only attribute. For example, 10:00 on a given day is written as that day alone.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property surveyDate() As Date
            Get
                Return Me.surveyDateField
            End Get
            Set(ByVal value As Date)
                Me.surveyDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set to True on read only when surveyDate was present in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property surveyDateSpecified() As Boolean
            Get
                Return Me.surveyDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.surveyDateFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Partial Public Class Equipment
        
        ''' <summary>
        ''' Holds a single object, so at most one of the four detail elements is stored. If the XML
        ''' carries more than one, the serializer keeps only the last one it reads.
        ''' </summary>
        Private itemField As Object
        
        Private itemsField() As Object
        
        ''' <summary>
        ''' The runtime type of the assigned object picks the element name. For example, an
        ''' InstrumentDetails instance writes an InstrumentDetails element, and an object of any
        ''' other type makes serialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("GPSAntennaDetails", GetType(GPSAntennaDetails)),  _
         System.Xml.Serialization.XmlElementAttribute("GPSReceiverDetails", GetType(GPSReceiverDetails)),  _
         System.Xml.Serialization.XmlElementAttribute("InstrumentDetails", GetType(InstrumentDetails)),  _
         System.Xml.Serialization.XmlElementAttribute("LaserDetails", GetType(LaserDetails))>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A mixed list of Feature and FieldNote entries, written in array order after Item.
        ''' Nothing writes no children.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),  _
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property
    End Class
    
End Namespace
