' Maps a group of LandXML 1.2 elements onto classes that System.Xml.Serialization.XmlSerializer
' reads and writes in the LandXML-1.2 namespace: straight lines, cross-section sets with their
' surfaces and points, and vertical profiles with their alignment and surface parts. Data moves
' only through property accessors, with the serializer creating each object and filling its
' child-element arrays and attributes. Objects nest as CrossSects → CrossSect → CrossSectSurf or
' DesignCrossSectSurf → CrossSectPnt, and Profile → ProfAlign or ProfSurf → PVI and curve
' elements. Optional numeric, enum and Boolean attributes each have an XmlIgnore'd ...Specified
' flag that decides whether the attribute is written and records whether it was read, so the value
' and its flag must be set together. Apart from storing values, the only logic is the CrossSectPnt
' constructor, which gives dataFormat a starting value; Option Strict Off permits implicit
' narrowing conversions and late binding in this file.
Option Strict Off
Option Explicit On

Namespace LandXMLClass


    ''' <summary>
    ''' Holds one straight Line element: Start and End points as child elements, any Feature
    ''' children, and descriptive attributes. The class-level attributes let XmlSerializer treat it
    ''' as a nested element or as a document root in the LandXML-1.2 namespace. DebuggerStepThrough
    ''' makes the debugger step over its accessors instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Line

        ''' <summary>
        ''' Backing store for the Start element; it stays Nothing until assigned or read, and while
        ''' Nothing no Start element is written.
        ''' </summary>
        Private startField As PointType

        ''' <summary>
        ''' Independent of startField; nothing in the class checks that both ends are present or
        ''' that they differ.
        ''' </summary>
        Private endField As PointType

        ''' <summary>
        ''' Nothing until set, so code that loops over Feature should test for Nothing first.
        ''' </summary>
        Private featureField() As Feature

        Private descField As String

        Private dirField As Double

        ''' <summary>
        ''' Double cannot be Nothing, so this flag is the only way the serializer can tell an absent
        ''' dir attribute from a dir of 0.
        ''' </summary>
        Private dirFieldSpecified As Boolean

        Private lengthField As Double

        Private lengthFieldSpecified As Boolean

        Private nameField As String

        Private staStartField As Double

        Private staStartFieldSpecified As Boolean

        ''' <summary>
        ''' Holds a stateType value that reaches the XML only while stateFieldSpecified is True.
        ''' </summary>
        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        Private oIDField As String

        Private noteField As String

        ''' <summary>
        ''' There is no XmlElement attribute, so the element name defaults to the property name
        ''' Start. The PointType object is stored by reference, so later changes to that object show
        ''' up through this property.
        ''' </summary>
        Public Property Start() As PointType
            Get
                Return Me.startField
            End Get
            Set(ByVal value As PointType)
                Me.startField = value
            End Set
        End Property

        ''' <summary>
        ''' End is bracketed because it is a Visual Basic keyword; the serialized element is still
        ''' named End.
        ''' </summary>
        Public Property [End]() As PointType
            Get
                Return Me.endField
            End Get
            Set(ByVal value As PointType)
                Me.endField = value
            End Set
        End Property

        ''' <summary>
        ''' Each Feature child element becomes one array entry, with no wrapping element around the
        ''' set, and output follows array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute only when dirSpecified is True, and setting dir does not set
        ''' that flag. For example, dir = 2.5 with dirSpecified False writes no dir attribute, while
        ''' reading dir="2.5" sets both the value and the flag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property dir() As Double
            Get
                Return Me.dirField
            End Get
            Set(ByVal value As Double)
                Me.dirField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer recognises the
        ''' &lt;member&gt;Specified name pattern: it checks this flag before writing dir, and it
        ''' sets the flag to True when dir is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property dirSpecified() As Boolean
            Get
                Return Me.dirFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dirFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same pairing as dir, so length = 12.5 is written as length="12.5" only when
        ''' lengthSpecified is True. Doubles are formatted with the invariant culture, so a decimal
        ''' point is used whatever the machine locale.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property lengthSpecified() As Boolean
            Get
                Return Me.lengthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.lengthFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' String attributes need no Specified flag, because a Nothing value simply omits the
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' A new Line has staStart 0 and staStartSpecified False, so no staStart attribute is
        ''' written until both are set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.staStartFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the XML name of the stateType member, and only when stateSpecified is True.
        ''' An enum value with no XML mapping makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Plain string attribute with no format check; any string, including Nothing, is accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property oID() As String
            Get
                Return Me.oIDField
            End Get
            Set(ByVal value As String)
                Me.oIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set(ByVal value As String)
                Me.noteField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Container for a set of cross sections, together with the volume-calculation settings that go
    ''' with them: calcMethod, curveCorrection, and swell and shrink factors. The class only stores
    ''' these settings and computes no volume from the CrossSect data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrossSects

        ''' <summary>
        ''' CrossSect children are kept in array order; nothing here sorts them by sta, so any
        ''' ordering by station comes from whoever fills the array.
        ''' </summary>
        Private crossSectField() As CrossSect

        Private featureField() As Feature

        Private descField As String

        Private nameField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        Private calcMethodField As xsVolCalcMethodType

        Private calcMethodFieldSpecified As Boolean

        ''' <summary>
        ''' Together with its Specified flag this Boolean has three states: absent, true and false.
        ''' </summary>
        Private curveCorrectionField As Boolean

        Private curveCorrectionFieldSpecified As Boolean

        Private swellFactorField As Double

        Private swellFactorFieldSpecified As Boolean

        Private shrinkFactorField As Double

        Private shrinkFactorFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("CrossSect")>
        Public Property CrossSect() As CrossSect()
            Get
                Return Me.crossSectField
            End Get
            Set(ByVal value As CrossSect())
                Me.crossSectField = value
            End Set
        End Property

        ''' <summary>
        ''' Members are written in declaration order, so Feature elements come after all CrossSect
        ''' elements on output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an xsVolCalcMethodType XML name only when calcMethodSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property calcMethod() As xsVolCalcMethodType
            Get
                Return Me.calcMethodField
            End Get
            Set(ByVal value As xsVolCalcMethodType)
                Me.calcMethodField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property calcMethodSpecified() As Boolean
            Get
                Return Me.calcMethodFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.calcMethodFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' For example, curveCorrection = False with curveCorrectionSpecified True writes
        ''' curveCorrection="false", and with the flag False the attribute is dropped. A reader gets
        ''' False in both cases but can tell them apart through curveCorrectionSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property curveCorrection() As Boolean
            Get
                Return Me.curveCorrectionField
            End Get
            Set(ByVal value As Boolean)
                Me.curveCorrectionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property curveCorrectionSpecified() As Boolean
            Get
                Return Me.curveCorrectionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.curveCorrectionFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given with no range check, so swellFactor = 1.25 with swellFactorSpecified
        ''' True writes swellFactor="1.25". Nothing in this class applies the factor to a volume.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property swellFactor() As Double
            Get
                Return Me.swellFactorField
            End Get
            Set(ByVal value As Double)
                Me.swellFactorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property swellFactorSpecified() As Boolean
            Get
                Return Me.swellFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.swellFactorFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of swellFactor: each has its own Specified flag, so either can be written
        ''' without the other.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property shrinkFactor() As Double
            Get
                Return Me.shrinkFactorField
            End Get
            Set(ByVal value As Double)
                Me.shrinkFactorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property shrinkFactorSpecified() As Boolean
            Get
                Return Me.shrinkFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.shrinkFactorFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One cross section at station sta. It holds existing-surface lines (CrossSectSurf),
    ''' point-built design surfaces (DesignCrossSectSurf), Feature children, and optional cut and
    ''' fill areas, centroids and volumes. Those figures are stored values only; nothing here
    ''' derives them from the surfaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrossSect

        ''' <summary>
        ''' CrossSectSurf and DesignCrossSectSurf are separate arrays, and members are written in
        ''' declaration order. On output, therefore, every CrossSectSurf element precedes every
        ''' DesignCrossSectSurf element.
        ''' </summary>
        Private crossSectSurfField() As CrossSectSurf

        Private designCrossSectSurfField() As DesignCrossSectSurf

        Private featureField() As Feature

        Private staField As Double

        Private nameField As String

        Private descField As String

        Private angleSkewField As Double

        Private angleSkewFieldSpecified As Boolean

        Private areaCutField As Double

        Private areaCutFieldSpecified As Boolean

        Private areaFillField As Double

        Private areaFillFieldSpecified As Boolean

        Private centroidCutField As Double

        Private centroidCutFieldSpecified As Boolean

        Private centroidFillField As Double

        Private centroidFillFieldSpecified As Boolean

        ''' <summary>
        ''' A string, so it has no Specified flag and is omitted when Nothing.
        ''' </summary>
        Private sectTypeField As String

        Private volumeCutField As Double

        Private volumeCutFieldSpecified As Boolean

        Private volumeFillField As Double

        Private volumeFillFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("CrossSectSurf")>
        Public Property CrossSectSurf() As CrossSectSurf()
            Get
                Return Me.crossSectSurfField
            End Get
            Set(ByVal value As CrossSectSurf())
                Me.crossSectSurfField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("DesignCrossSectSurf")>
        Public Property DesignCrossSectSurf() As DesignCrossSectSurf()
            Get
                Return Me.designCrossSectSurfField
            End Get
            Set(ByVal value As DesignCrossSectSurf())
                Me.designCrossSectSurfField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        ''' <summary>
        ''' sta has no Specified partner, so it is always written. A CrossSect created without
        ''' setting sta writes sta="0", and a missing sta on input also reads as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property sta() As Double
            Get
                Return Me.staField
            End Get
            Set(ByVal value As Double)
                Me.staField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        ''' <summary>
        ''' Optional; written only while angleSkewSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property angleSkew() As Double
            Get
                Return Me.angleSkewField
            End Get
            Set(ByVal value As Double)
                Me.angleSkewField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property angleSkewSpecified() As Boolean
            Get
                Return Me.angleSkewFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.angleSkewFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The cut and fill areas, centroids and volumes are six independent optional values, each
        ''' with its own Specified flag. Setting areaCut does not mark areaFill, and none of the six
        ''' is checked against the others.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property areaCut() As Double
            Get
                Return Me.areaCutField
            End Get
            Set(ByVal value As Double)
                Me.areaCutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property areaCutSpecified() As Boolean
            Get
                Return Me.areaCutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.areaCutFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property areaFill() As Double
            Get
                Return Me.areaFillField
            End Get
            Set(ByVal value As Double)
                Me.areaFillField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property areaFillSpecified() As Boolean
            Get
                Return Me.areaFillFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.areaFillFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a plain Double; this class applies no unit or reference point to it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property centroidCut() As Double
            Get
                Return Me.centroidCutField
            End Get
            Set(ByVal value As Double)
                Me.centroidCutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property centroidCutSpecified() As Boolean
            Get
                Return Me.centroidCutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.centroidCutFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property centroidFill() As Double
            Get
                Return Me.centroidFillField
            End Get
            Set(ByVal value As Double)
                Me.centroidFillField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property centroidFillSpecified() As Boolean
            Get
                Return Me.centroidFillFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.centroidFillFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property sectType() As String
            Get
                Return Me.sectTypeField
            End Get
            Set(ByVal value As String)
                Me.sectTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' For example, volumeCut = 340.0 with volumeCutSpecified True and volumeFill left unset
        ''' writes volumeCut="340" and no volumeFill attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property volumeCut() As Double
            Get
                Return Me.volumeCutField
            End Get
            Set(ByVal value As Double)
                Me.volumeCutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property volumeCutSpecified() As Boolean
            Get
                Return Me.volumeCutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.volumeCutFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property volumeFill() As Double
            Get
                Return Me.volumeFillField
            End Get
            Set(ByVal value As Double)
                Me.volumeFillField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property volumeFillSpecified() As Boolean
            Get
                Return Me.volumeFillFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.volumeFillFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A surface line in a cross section, made of raw point-list text plus Feature children and
    ''' name, desc and state attributes. The coordinates are not parsed here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrossSectSurf

        ''' <summary>
        ''' Nothing until set; a surface with no point lists writes no PntList2D children.
        ''' </summary>
        Private pntList2DField() As String

        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' Each PntList2D element maps to one string whose text is kept exactly as read, so
        ''' splitting it into coordinate values is left to the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D")>
        Public Property PntList2D() As String()
            Get
                Return Me.pntList2DField
            End Get
            Set(ByVal value As String())
                Me.pntList2DField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A design surface in a cross section, built from CrossSectPnt children. It carries optional
    ''' side, material and closed-area values plus stored thickness, width, area and volume, which
    ''' it keeps without computing them from the points.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class DesignCrossSectSurf

        ''' <summary>
        ''' Points are kept in array order, which is also the order they are written back; nothing
        ''' here sorts them by any coordinate.
        ''' </summary>
        Private crossSectPntField() As CrossSectPnt

        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        Private sideField As sideofRoadType

        Private sideFieldSpecified As Boolean

        Private materialField As String

        Private closedAreaField As Boolean

        Private closedAreaFieldSpecified As Boolean

        Private typicalThicknessField As Double

        Private typicalThicknessFieldSpecified As Boolean

        Private typicalWidthField As Double

        Private typicalWidthFieldSpecified As Boolean

        Private areaField As Double

        Private areaFieldSpecified As Boolean

        Private volumeField As Double

        Private volumeFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("CrossSectPnt")>
        Public Property CrossSectPnt() As CrossSectPnt()
            Get
                Return Me.crossSectPntField
            End Get
            Set(ByVal value As CrossSectPnt())
                Me.crossSectPntField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the XML name of the sideofRoadType value, and only when sideSpecified is
        ''' True. A new object holds that enum's zero value with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property side() As sideofRoadType
            Get
                Return Me.sideField
            End Get
            Set(ByVal value As sideofRoadType)
                Me.sideField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property sideSpecified() As Boolean
            Get
                Return Me.sideFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sideFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' material has no Specified flag and is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set(ByVal value As String)
                Me.materialField = value
            End Set
        End Property

        ''' <summary>
        ''' Three-state like CrossSects.curveCorrection: closedAreaSpecified separates an absent
        ''' attribute from an explicit false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property closedArea() As Boolean
            Get
                Return Me.closedAreaField
            End Get
            Set(ByVal value As Boolean)
                Me.closedAreaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property closedAreaSpecified() As Boolean
            Get
                Return Me.closedAreaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.closedAreaFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' typicalThickness and typicalWidth are separate optional doubles. For example, setting
        ''' typicalWidth = 3.6 with its flag True and leaving thickness untouched writes only
        ''' typicalWidth="3.6".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property typicalThickness() As Double
            Get
                Return Me.typicalThicknessField
            End Get
            Set(ByVal value As Double)
                Me.typicalThicknessField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property typicalThicknessSpecified() As Boolean
            Get
                Return Me.typicalThicknessFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.typicalThicknessFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property typicalWidth() As Double
            Get
                Return Me.typicalWidthField
            End Get
            Set(ByVal value As Double)
                Me.typicalWidthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property typicalWidthSpecified() As Boolean
            Get
                Return Me.typicalWidthFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.typicalWidthFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' area and volume are stored figures. Nothing here checks them against the points or
        ''' against the parent CrossSect's cut and fill values.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property area() As Double
            Get
                Return Me.areaField
            End Get
            Set(ByVal value As Double)
                Me.areaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property areaSpecified() As Boolean
            Get
                Return Me.areaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.areaFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property volume() As Double
            Get
                Return Me.volumeField
            End Get
            Set(ByVal value As Double)
                Me.volumeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property volumeSpecified() As Boolean
            Get
                Return Me.volumeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.volumeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A point within a design surface. It inherits what PointType defines and adds dataFormat plus
    ''' optional alignment, plan-feature and parcel references, each with its own station. The three
    ''' references are independent: any combination may be set, and none is resolved against other
    ''' objects here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CrossSectPnt
        Inherits PointType

        ''' <summary>
        ''' Starts at dataFormatType.OffsetElevation, set by the constructor, rather than at the
        ''' enum's zero value.
        ''' </summary>
        Private dataFormatField As dataFormatType

        Private alignRefField As String

        Private alignRefStationField As Double

        Private alignRefStationFieldSpecified As Boolean

        Private planFeatureRefField As String

        Private planFeatureRefStationField As Double

        Private planFeatureRefStationFieldSpecified As Boolean

        Private parcelRefField As String

        Private parcelRefStationField As Double

        Private parcelRefStationFieldSpecified As Boolean

        ''' <summary>
        ''' MyBase.New() runs PointType's construction first, and only then is dataFormat set. The
        ''' serializer assigns only attributes that are present, so a point read without a
        ''' dataFormat attribute keeps OffsetElevation.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Me.dataFormatField = dataFormatType.OffsetElevation
        End Sub

        ''' <summary>
        ''' There is no Specified flag here. Instead, DefaultValueAttribute lets XmlSerializer skip
        ''' the attribute when the value equals the declared default, and write it otherwise.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(0)>
        Public Property dataFormat() As dataFormatType
            Get
                Return Me.dataFormatField
            End Get
            Set(ByVal value As dataFormatType)
                Me.dataFormatField = value
            End Set
        End Property

        ''' <summary>
        ''' The reference is kept as a string only. Its station has a separate Specified flag, so
        ''' the reference can be written without a station.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property alignRef() As String
            Get
                Return Me.alignRefField
            End Get
            Set(ByVal value As String)
                Me.alignRefField = value
            End Set
        End Property

        ''' <summary>
        ''' For example, alignRef set and alignRefStation = 150.0 with alignRefStationSpecified True
        ''' writes both attributes; with the flag False only alignRef appears.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property alignRefStation() As Double
            Get
                Return Me.alignRefStationField
            End Get
            Set(ByVal value As Double)
                Me.alignRefStationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property alignRefStationSpecified() As Boolean
            Get
                Return Me.alignRefStationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.alignRefStationFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same pattern as alignRef and alignRefStation, but for a plan feature.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property planFeatureRef() As String
            Get
                Return Me.planFeatureRefField
            End Get
            Set(ByVal value As String)
                Me.planFeatureRefField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property planFeatureRefStation() As Double
            Get
                Return Me.planFeatureRefStationField
            End Get
            Set(ByVal value As Double)
                Me.planFeatureRefStationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property planFeatureRefStationSpecified() As Boolean
            Get
                Return Me.planFeatureRefStationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.planFeatureRefStationFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property parcelRef() As String
            Get
                Return Me.parcelRefField
            End Get
            Set(ByVal value As String)
                Me.parcelRefField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing ties parcelRefStation to parcelRef, so a station can be written even while
        ''' parcelRef is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property parcelRefStation() As Double
            Get
                Return Me.parcelRefStationField
            End Get
            Set(ByVal value As Double)
                Me.parcelRefStationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property parcelRefStationSpecified() As Boolean
            Get
                Return Me.parcelRefStationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.parcelRefStationFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A vertical profile made of an ordered, mixed list of ProfAlign and ProfSurf children,
    ''' Feature children, and optional start station and state. Items is the only route to those
    ''' children, so code reading a Profile must test each entry's runtime type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class Profile

        ''' <summary>
        ''' Holds ProfAlign and ProfSurf objects in one array, so their order relative to each other
        ''' in the XML survives a round trip.
        ''' </summary>
        Private itemsField() As Object

        Private featureField() As Feature

        Private descField As String

        Private nameField As String

        Private staStartField As Double

        Private staStartFieldSpecified As Boolean

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' On read, the element name picks the type, so a ProfAlign element becomes a ProfAlign
        ''' object and a ProfSurf element becomes a ProfSurf object. On write, each entry's runtime
        ''' type picks the element name. An entry of any other type makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ProfAlign", GetType(ProfAlign)),  _
         System.Xml.Serialization.XmlElementAttribute("ProfSurf", GetType(ProfSurf))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Declared after Items, so Feature elements are written after all ProfAlign and ProfSurf
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' A new Profile writes no staStart attribute until staStartSpecified is set to True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set(ByVal value As Double)
                Me.staStartField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.staStartFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The alignment part of a profile: an ordered mix of PVI, ParaCurve, UnsymParaCurve and
    ''' CircCurve children, plus Feature children and name, desc and state attributes. Most of each
    ''' child's data sits in its text content, so this class fixes only the sequence.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class ProfAlign

        ''' <summary>
        ''' Holds the four child kinds in a single array so that their document order is kept.
        ''' </summary>
        Private itemsField() As Object

        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' The four XmlElement attributes form a choice, and entries are added in document order.
        ''' For example, PVI, ParaCurve, PVI in the XML yields a three-entry array of those types,
        ''' and writing it back reproduces that order. An object of another type in the array makes
        ''' serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CircCurve", GetType(CircCurve)),  _
         System.Xml.Serialization.XmlElementAttribute("PVI", GetType(PVI)),  _
         System.Xml.Serialization.XmlElementAttribute("ParaCurve", GetType(ParaCurve)),  _
         System.Xml.Serialization.XmlElementAttribute("UnsymParaCurve", GetType(UnsymParaCurve))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A circular curve element with length and radius attributes plus free text content. Neither
    ''' number has a Specified flag, so both are always written and a missing attribute reads as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class CircCurve

        Private lengthField As Double

        Private radiusField As Double

        Private descField As String

        Private textField() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        ''' <summary>
        ''' No sign or range check is made; the stored value is written back exactly as given.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property radius() As Double
            Get
                Return Me.radiusField
            End Get
            Set(ByVal value As Double)
                Me.radiusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlText gathers the element's text content into this array. On write, the strings are
        ''' emitted one after another with nothing between them, so any separator has to be inside
        ''' the strings themselves.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A profile element holding only desc and text content. Its values are carried as text in Text
    ''' and are not parsed here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class PVI

        Private descField As String

        Private textField() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        ''' <summary>
        ''' Handled the same way as CircCurve.Text; with Text left Nothing, the element is written
        ''' with no content.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A curve element with a single length attribute and text content; length has no Specified
    ''' flag, so it is written even when it is 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class ParaCurve

        Private lengthField As Double

        Private descField As String

        Private textField() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property length() As Double
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As Double)
                Me.lengthField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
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
    Public Class UnsymParaCurve

        ''' <summary>
        ''' lengthIn and lengthOut are each always written and read as 0 when absent; nothing here
        ''' requires them to differ or adds them together.
        ''' </summary>
        Private lengthInField As Double

        Private lengthOutField As Double

        Private descField As String

        Private textField() As String

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property lengthIn() As Double
            Get
                Return Me.lengthInField
            End Get
            Set(ByVal value As Double)
                Me.lengthInField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property lengthOut() As Double
            Get
                Return Me.lengthOutField
            End Get
            Set(ByVal value As Double)
                Me.lengthOutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A surface line within a profile, stored the same way as CrossSectSurf: raw PntList2D text,
    ''' Feature children, and name, desc and state attributes. It sits in Profile.Items alongside
    ''' ProfAlign entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=false)>  _
    Public Class ProfSurf

        Private pntList2DField() As String

        Private featureField() As Feature

        Private nameField As String

        Private descField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' Each PntList2D element becomes one string with its text kept as read; nothing here
        ''' splits or validates the coordinates.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D")>
        Public Property PntList2D() As String()
            Get
                Return Me.pntList2DField
            End Get
            Set(ByVal value As String())
                Me.pntList2DField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        ''' <summary>
        ''' As in the other classes, state is written only while this flag is True, and reading a
        ''' state attribute sets it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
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
