' Maps the pipe shape, pipe flow, plan feature, project, roadway and intersection elements of the
' LandXML schema to .NET objects that System.Xml.Serialization.XmlSerializer reads and writes.
' Each class only holds data: every property stores or returns its backing field, so no member
' here computes, converts or validates anything, and any checks belong to calling code. Optional
' numeric and enum attributes come as a value property plus an XmlIgnore'd Boolean with the same
' name and Specified appended. The serializer uses that flag both to decide whether to write the
' attribute and to report whether it was read. Child content is either a typed Feature array or an
' Object array whose allowed element names and types are fixed by stacked XmlElementAttribute
' entries, and every class can hold Feature children.
Namespace LandXMLClass

    ''' <summary>
    ''' Holds one CircPipe element with its size, hydraulic and material attributes. AnonymousType
    ''' keeps the class from appearing as a named schema type, and XmlRoot lets a CircPipe be
    ''' serialized on its own as a document root in the LandXML namespace. DebuggerStepThrough makes
    ''' the debugger step over these one-line accessors, and Serializable also allows runtime
    ''' serialization of the fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class CircPipe
        ''' <summary>
        ''' Backing array for the repeated Feature children; it is Nothing on a new object, so code
        ''' that loops over Feature must test for Nothing before iterating.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Has no Specified partner, so diameter is always written: a CircPipe whose diameter was
        ''' never set goes out as diameter="0". A document lacking the attribute reads back as 0,
        ''' which cannot be told apart from an explicit zero.
        ''' </summary>
        Private diameterField As Double

        ''' <summary>
        ''' String attributes need no flag, because the serializer leaves a Nothing string out of
        ''' the output.
        ''' </summary>
        Private descField As String

        Private hazenWilliamsField As Double

        ''' <summary>
        ''' Gates hazenWilliamsField. The serializer writes the attribute only while this is True
        ''' and sets it True when the attribute is present on read. For example, setting
        ''' hazenWilliams to 130 alone writes nothing; hazenWilliamsSpecified must also be set True
        ''' for hazenWilliams="130" to appear.
        ''' </summary>
        Private hazenWilliamsFieldSpecified As Boolean

        Private manningsField As Double

        ''' <summary>
        ''' Same pairing for mannings: reading mannings="0.013" gives mannings 0.013 with
        ''' manningsSpecified True, while an absent attribute leaves 0 and False.
        ''' </summary>
        Private manningsFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        ''' <summary>
        ''' Same rule for thickness. Clearing this flag drops the attribute on the next write but
        ''' keeps the stored number, so the value is still there if the flag is set again.
        ''' </summary>
        Private thicknessFieldSpecified As Boolean

        ''' <summary>
        ''' XmlElement with the name Feature writes each array entry as a sibling Feature element
        ''' directly under CircPipe, with no wrapper element. A Nothing or empty array writes no
        ''' Feature elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        ''' <summary>
        ''' The XML attribute name is taken from the property name, so renaming this property
        ''' changes the attribute and stops existing files from reading into it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property diameter() As Double
            Get
                Return Me.diameterField
            End Get
            Set
                Me.diameterField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hazenWilliams() As Double
            Get
                Return Me.hazenWilliamsField
            End Get
            Set
                Me.hazenWilliamsField = Value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. The serializer links it to hazenWilliams only
        ''' through the name pattern member plus Specified, so renaming either half silently breaks
        ''' the pairing and the attribute is then always written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hazenWilliamsSpecified() As Boolean
            Get
                Return Me.hazenWilliamsFieldSpecified
            End Get
            Set
                Me.hazenWilliamsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property mannings() As Double
            Get
                Return Me.manningsField
            End Get
            Set
                Me.manningsField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property manningsSpecified() As Boolean
            Get
                Return Me.manningsFieldSpecified
            End Get
            Set
                Me.manningsFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' Free text; no list of allowed values is enforced here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set
                Me.materialField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set
                Me.thicknessField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set
                Me.thicknessFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one EggPipe element. Apart from the shape, the members match CircPipe: two size
    ''' attributes, height and span, replace diameter, and the hydraulic, material and thickness
    ''' attributes follow the same flag rules.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class EggPipe
        Private featureField() As Feature

        ''' <summary>
        ''' No Specified flag, so height is written on every save; an EggPipe built without setting
        ''' it writes height="0".
        ''' </summary>
        Private heightField As Double

        ''' <summary>
        ''' Stored separately from height; nothing here relates the two, so any pair of values is
        ''' accepted and written as given.
        ''' </summary>
        Private spanField As Double

        Private descField As String

        Private hazenWilliamsField As Double

        ''' <summary>
        ''' Starts False, so a new EggPipe omits hazenWilliams until a caller sets this flag True.
        ''' </summary>
        Private hazenWilliamsFieldSpecified As Boolean

        Private manningsField As Double

        Private manningsFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        Private thicknessFieldSpecified As Boolean

        ''' <summary>
        ''' Feature elements are written as children of EggPipe, while all the scalar members below
        ''' go on the EggPipe start tag as attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property span() As Double
            Get
                Return Me.spanField
            End Get
            Set
                Me.spanField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hazenWilliams() As Double
            Get
                Return Me.hazenWilliamsField
            End Get
            Set
                Me.hazenWilliamsField = Value
            End Set
        End Property

        ''' <summary>
        ''' Assigning hazenWilliams does not change this flag, so code that builds an EggPipe for
        ''' output must set both properties.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hazenWilliamsSpecified() As Boolean
            Get
                Return Me.hazenWilliamsFieldSpecified
            End Get
            Set
                Me.hazenWilliamsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property mannings() As Double
            Get
                Return Me.manningsField
            End Get
            Set
                Me.manningsField = Value
            End Set
        End Property

        ''' <summary>
        ''' When a document omits mannings, this stays False and mannings stays 0. Check the flag,
        ''' not the value, to know whether the attribute was given.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property manningsSpecified() As Boolean
            Get
                Return Me.manningsFieldSpecified
            End Get
            Set
                Me.manningsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set
                Me.materialField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set
                Me.thicknessField = Value
            End Set
        End Property

        ''' <summary>
        ''' Controls only thickness; the other two optional attributes have their own flags and can
        ''' be present or absent in any combination.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set
                Me.thicknessFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one ElliPipe element with the same members as EggPipe. It declares no base type or
    ''' interface shared with the other pipe shapes, so code that handles several shapes must treat
    ''' each class on its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class ElliPipe
        Private featureField() As Feature

        ''' <summary>
        ''' Written on every save, like EggPipe.height; an unset value goes out as height="0".
        ''' </summary>
        Private heightField As Double

        ''' <summary>
        ''' Independent of height and never checked against it.
        ''' </summary>
        Private spanField As Double

        Private descField As String

        Private hazenWilliamsField As Double

        ''' <summary>
        ''' Like the other Specified fields, this is False by default, so hazenWilliams is omitted
        ''' until the flag is set.
        ''' </summary>
        Private hazenWilliamsFieldSpecified As Boolean

        Private manningsField As Double

        Private manningsFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        Private thicknessFieldSpecified As Boolean

        ''' <summary>
        ''' Each entry becomes one Feature child element of ElliPipe, written in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property span() As Double
            Get
                Return Me.spanField
            End Get
            Set
                Me.spanField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hazenWilliams() As Double
            Get
                Return Me.hazenWilliamsField
            End Get
            Set
                Me.hazenWilliamsField = Value
            End Set
        End Property

        ''' <summary>
        ''' The serializer finds this flag by name, so its name must stay exactly hazenWilliams
        ''' followed by Specified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hazenWilliamsSpecified() As Boolean
            Get
                Return Me.hazenWilliamsFieldSpecified
            End Get
            Set
                Me.hazenWilliamsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property mannings() As Double
            Get
                Return Me.manningsField
            End Get
            Set
                Me.manningsField = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading a file that has no mannings attribute leaves this False; writing then omits
        ''' mannings again, so optional attributes survive a read and write unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property manningsSpecified() As Boolean
            Get
                Return Me.manningsFieldSpecified
            End Get
            Set
                Me.manningsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set
                Me.materialField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set
                Me.thicknessField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set
                Me.thicknessFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one RectPipe element. Its size is given by height and width, where EggPipe and
    ''' ElliPipe use height and span; everything else follows the CircPipe pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class RectPipe
        Private featureField() As Feature

        ''' <summary>
        ''' No Specified flag; height is always written, as 0 if it was never set.
        ''' </summary>
        Private heightField As Double

        ''' <summary>
        ''' Also always written. A RectPipe filled in with only height still outputs width="0".
        ''' </summary>
        Private widthField As Double

        Private descField As String

        Private hazenWilliamsField As Double

        Private hazenWilliamsFieldSpecified As Boolean

        Private manningsField As Double

        Private manningsFieldSpecified As Boolean

        Private materialField As String

        Private thicknessField As Double

        ''' <summary>
        ''' Guards thickness the same way as in the other shapes: False leaves the attribute out
        ''' regardless of the stored number.
        ''' </summary>
        Private thicknessFieldSpecified As Boolean

        ''' <summary>
        ''' The property name Feature matches the element name passed to XmlElement, so each entry
        ''' is written as a Feature element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property width() As Double
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hazenWilliams() As Double
            Get
                Return Me.hazenWilliamsField
            End Get
            Set
                Me.hazenWilliamsField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hazenWilliamsSpecified() As Boolean
            Get
                Return Me.hazenWilliamsFieldSpecified
            End Get
            Set
                Me.hazenWilliamsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property mannings() As Double
            Get
                Return Me.manningsField
            End Get
            Set
                Me.manningsField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property manningsSpecified() As Boolean
            Get
                Return Me.manningsFieldSpecified
            End Get
            Set
                Me.manningsFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property material() As String
            Get
                Return Me.materialField
            End Get
            Set
                Me.materialField = Value
            End Set
        End Property

        ''' <summary>
        ''' Written only when thicknessSpecified is True. If a file has thickness="0", the value
        ''' reads as 0 and the flag as True, unlike an absent attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property thickness() As Double
            Get
                Return Me.thicknessField
            End Get
            Set
                Me.thicknessField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property thicknessSpecified() As Boolean
            Get
                Return Me.thicknessFieldSpecified
            End Get
            Set
                Me.thicknessFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds flow values for one pipe. Only flowIn is written unconditionally; every other numeric
    ''' attribute has its own Specified flag, so a PipeFlow can carry any subset of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class PipeFlow

        ''' <summary>
        ''' Feature children of PipeFlow; Nothing until assigned.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' No flag: a PipeFlow always writes flowIn, so an object with no flow set writes
        ''' flowIn="0". No member of this class derives it from the other values.
        ''' </summary>
        Private flowInField As Double

        Private areaCatchmentField As Double

        ''' <summary>
        ''' Starts False, so areaCatchment is left out of new objects until a caller sets it True.
        ''' </summary>
        Private areaCatchmentFieldSpecified As Boolean

        Private descField As String

        Private depthCriticalField As Double

        ''' <summary>
        ''' Paired with depthCriticalField; both are only stored, and nothing here fills them in
        ''' from the pipe shapes.
        ''' </summary>
        Private depthCriticalFieldSpecified As Boolean

        Private hglDownField As Double

        ''' <summary>
        ''' hglDown and hglUp have separate flags. For example, hglUpSpecified True with
        ''' hglDownSpecified False writes only hglUp, and reading that output gives the same flags
        ''' back.
        ''' </summary>
        Private hglDownFieldSpecified As Boolean

        Private hglUpField As Double

        Private hglUpFieldSpecified As Boolean

        Private intensityField As Double

        ''' <summary>
        ''' When intensity is read from a file, this becomes True even if the value is 0, so the
        ''' flag, not the number, shows whether the attribute was present.
        ''' </summary>
        Private intensityFieldSpecified As Boolean

        Private runoffCoeffField As Double

        ''' <summary>
        ''' Guards runoffCoeff; the setter stores any Double, so no range is enforced here.
        ''' </summary>
        Private runoffCoeffFieldSpecified As Boolean

        Private slopeCriticalField As Double

        Private slopeCriticalFieldSpecified As Boolean

        Private timeInletField As Double

        ''' <summary>
        ''' Guards timeInlet; an absent attribute leaves timeInlet at 0 with this flag False.
        ''' </summary>
        Private timeInletFieldSpecified As Boolean

        Private velocityCriticalField As Double

        ''' <summary>
        ''' Last of the paired flags; like the others it has no effect on any value, only on whether
        ''' velocityCritical is written.
        ''' </summary>
        Private velocityCriticalFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        ''' <summary>
        ''' Always part of the output, even when left at 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property flowIn() As Double
            Get
                Return Me.flowInField
            End Get
            Set
                Me.flowInField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property areaCatchment() As Double
            Get
                Return Me.areaCatchmentField
            End Get
            Set
                Me.areaCatchmentField = Value
            End Set
        End Property

        ''' <summary>
        ''' Worked case: setting areaCatchment to 2.5 and areaCatchmentSpecified to True writes
        ''' areaCatchment="2.5". Setting the flag back to False omits the attribute but leaves 2.5
        ''' stored.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property areaCatchmentSpecified() As Boolean
            Get
                Return Me.areaCatchmentFieldSpecified
            End Get
            Set
                Me.areaCatchmentFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property depthCritical() As Double
            Get
                Return Me.depthCriticalField
            End Get
            Set
                Me.depthCriticalField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property depthCriticalSpecified() As Boolean
            Get
                Return Me.depthCriticalFieldSpecified
            End Get
            Set
                Me.depthCriticalFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hglDown() As Double
            Get
                Return Me.hglDownField
            End Get
            Set
                Me.hglDownField = Value
            End Set
        End Property

        ''' <summary>
        ''' Read and written independently of hglUpSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hglDownSpecified() As Boolean
            Get
                Return Me.hglDownFieldSpecified
            End Get
            Set
                Me.hglDownFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property hglUp() As Double
            Get
                Return Me.hglUpField
            End Get
            Set
                Me.hglUpField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property hglUpSpecified() As Boolean
            Get
                Return Me.hglUpFieldSpecified
            End Get
            Set
                Me.hglUpFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property intensity() As Double
            Get
                Return Me.intensityField
            End Get
            Set
                Me.intensityField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property intensitySpecified() As Boolean
            Get
                Return Me.intensityFieldSpecified
            End Get
            Set
                Me.intensityFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property runoffCoeff() As Double
            Get
                Return Me.runoffCoeffField
            End Get
            Set
                Me.runoffCoeffField = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting runoffCoeff without this flag produces no runoffCoeff attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property runoffCoeffSpecified() As Boolean
            Get
                Return Me.runoffCoeffFieldSpecified
            End Get
            Set
                Me.runoffCoeffFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property slopeCritical() As Double
            Get
                Return Me.slopeCriticalField
            End Get
            Set
                Me.slopeCriticalField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property slopeCriticalSpecified() As Boolean
            Get
                Return Me.slopeCriticalFieldSpecified
            End Get
            Set
                Me.slopeCriticalFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property timeInlet() As Double
            Get
                Return Me.timeInletField
            End Get
            Set
                Me.timeInletField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property timeInletSpecified() As Boolean
            Get
                Return Me.timeInletFieldSpecified
            End Get
            Set
                Me.timeInletFieldSpecified = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property velocityCritical() As Double
            Get
                Return Me.velocityCriticalField
            End Get
            Set
                Me.velocityCriticalField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property velocityCriticalSpecified() As Boolean
            Get
                Return Me.velocityCriticalFieldSpecified
            End Get
            Set
                Me.velocityCriticalFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds a group of plan features under one element, with a name, description and optional
    ''' state. Two typed lists hold the children: PlanFeature entries and Feature entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class PlanFeatures
        ''' <summary>
        ''' Typed list of PlanFeature children. It is kept apart from Feature, so both lists must be
        ''' checked to see all children.
        ''' </summary>
        Private planFeatureField() As PlanFeature

        ''' <summary>
        ''' Feature children stored apart from the PlanFeature list.
        ''' </summary>
        Private featureField() As Feature

        Private descField As String

        Private nameField As String

        ''' <summary>
        ''' Holds the enum's default value until set. It is written only while stateSpecified is
        ''' True, using the serializer's text for the enum member.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' False on a new object, so state is omitted even though stateField holds the enum
        ''' default.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' The property shares its name with the PlanFeature class. The XmlElement name PlanFeature
        ''' fixes the element name for each entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PlanFeature")>
        Public Property PlanFeature() As PlanFeature()
            Get
                Return Me.planFeatureField
            End Get
            Set
                Me.planFeatureField = Value
            End Set
        End Property

        ''' <summary>
        ''' On write, element members come out in declaration order, so all PlanFeature children
        ''' appear before all Feature children whatever order the caller filled them in.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set
                Me.featureField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain string; nothing here checks that names are unique within the file.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = Value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML; the serializer pairs it with state by name.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one plan feature whose child content is a single ordered list of mixed element types,
    ''' plus name, description and optional state attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class PlanFeature
        ''' <summary>
        ''' Mixed list where position is kept: entries are written back in array order, each as the
        ''' element that matches its runtime type.
        ''' </summary>
        Private itemsField() As Object

        Private descField As String

        Private nameField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' Each XmlElement entry ties an element name to a type. A Location element reads into a
        ''' PointType object, and a PointType entry is written as Location. An entry of any other
        ''' type makes serialization fail, and readers must test each entry's type before casting
        ''' it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("CoordGeom", GetType(CoordGeom)),
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
         System.Xml.Serialization.XmlElementAttribute("FieldNote", GetType(FieldNote)),
         System.Xml.Serialization.XmlElementAttribute("Location", GetType(PointType))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property

        ''' <summary>
        ''' Enum attribute with the same flag rule as PlanFeatures.state.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = Value
            End Set
        End Property

        ''' <summary>
        ''' Must be set True together with state for the attribute to appear in output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds project information with name, description and optional state. Its child list keeps
    ''' both Feature elements and any other elements it does not model.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Project
        ''' <summary>
        ''' Feature elements become Feature objects. XmlAnyElement keeps any other child element as
        ''' a System.Xml.XmlElement, so content this class does not model survives a read and write.
        ''' </summary>
        Private itemsField() As Object

        Private nameField As String

        Private descField As String

        Private stateField As stateType

        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' Entries added in code must be Feature or System.Xml.XmlElement objects. XmlElement
        ''' entries are written back as they are, and any other type makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(),
         System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property

        ''' <summary>
        ''' Written only when stateSpecified is True; otherwise the stored value is ignored on
        ''' output.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Top-level holder for roadway data. One ordered Object list mixes Feature, Intersections and
    ''' Roadway children, and name, desc and state sit on the element as attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Roadways

        ''' <summary>
        ''' Ordered mixed list. For example, an array holding a Roadway, then a Feature, then an
        ''' Intersections object writes Roadway, Feature and Intersections elements in that order.
        ''' </summary>
        Private itemsField() As Object
        Private nameField As String
        Private descField As String
        Private stateField As stateType
        Private stateFieldSpecified As Boolean
        ''' <summary>
        ''' Type tests on each entry are needed to pick out roadways. Adding an object whose type is
        ''' not one of the three listed makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
        System.Xml.Serialization.XmlElementAttribute("Intersections", GetType(Intersections)),
        System.Xml.Serialization.XmlElementAttribute("Roadway", GetType(Roadway))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set
                Me.descField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = Value
            End Set
        End Property
        ''' <summary>
        ''' Written without parentheses, but this is the same XmlIgnore attribute used elsewhere.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set
                Me.stateFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds only child elements and no attributes. Its Items list mixes Feature and Intersection
    ''' entries in document order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Intersections
        ''' <summary>
        ''' Nothing on a new object, which writes an empty Intersections element.
        ''' </summary>
        Private itemsField() As Object
        ''' <summary>
        ''' Intersection entries come back as Intersection objects and Feature entries as Feature
        ''' objects; an entry of any other type makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
        System.Xml.Serialization.XmlElementAttribute("Intersection", GetType(Intersection))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Holds one Intersection element: a mixed list of detail elements plus attributes that refer
    ''' to two roadways by text, each with an optional numeric value, and an optional construction
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Intersection
        ''' <summary>
        ''' Ordered mixed list of the eight detail types named on the Items property.
        ''' </summary>
        Private itemsField() As Object
        ''' <summary>
        ''' Kept as plain text; nothing in this class resolves it against the Roadway objects in a
        ''' Roadways list.
        ''' </summary>
        Private roadwayRefField As String
        Private roadwayPIField As Double
        ''' <summary>
        ''' Lets roadwayPI be left out; when False, roadwayPI is not written even if it holds a
        ''' value.
        ''' </summary>
        Private roadwayPIFieldSpecified As Boolean
        ''' <summary>
        ''' Also a plain string that nothing here checks against any other object.
        ''' </summary>
        Private intersectingRoadwayRefField As String
        Private intersectRoadwayPIField As Double
        ''' <summary>
        ''' Independent of roadwayPIFieldSpecified; either value can be present without the other.
        ''' </summary>
        Private intersectRoadwayPIFieldSpecified As Boolean
        Private contructionTypeField As intersectionConstructionType
        ''' <summary>
        ''' Starts False, so contructionType is omitted until the flag is set.
        ''' </summary>
        Private contructionTypeFieldSpecified As Boolean
        ''' <summary>
        ''' Each of the eight element names maps to one type. An entry's runtime type picks its
        ''' element name on write, and an unlisted type makes serialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Corner", GetType(Corner)),
        System.Xml.Serialization.XmlElementAttribute("Curb", GetType(Curb)),
        System.Xml.Serialization.XmlElementAttribute("Feature", GetType(Feature)),
        System.Xml.Serialization.XmlElementAttribute("Timing", GetType(Timing)),
        System.Xml.Serialization.XmlElementAttribute("TrafficControl", GetType(TrafficControl)),
        System.Xml.Serialization.XmlElementAttribute("TurnRestriction", GetType(TurnRestriction)),
        System.Xml.Serialization.XmlElementAttribute("TurnSpeed", GetType(TurnSpeed)),
        System.Xml.Serialization.XmlElementAttribute("Volume", GetType(Volume))>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property roadwayRef() As String
            Get
                Return Me.roadwayRefField
            End Get
            Set
                Me.roadwayRefField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property roadwayPI() As Double
            Get
                Return Me.roadwayPIField
            End Get
            Set
                Me.roadwayPIField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property roadwayPISpecified() As Boolean
            Get
                Return Me.roadwayPIFieldSpecified
            End Get
            Set
                Me.roadwayPIFieldSpecified = Value
            End Set
        End Property
        ''' <summary>
        ''' Attribute names follow the property names exactly, so intersectingRoadwayRef and
        ''' intersectRoadwayPI are written as spelled here, and files must use the same names to be
        ''' read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property intersectingRoadwayRef() As String
            Get
                Return Me.intersectingRoadwayRefField
            End Get
            Set
                Me.intersectingRoadwayRefField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property intersectRoadwayPI() As Double
            Get
                Return Me.intersectRoadwayPIField
            End Get
            Set
                Me.intersectRoadwayPIField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property intersectRoadwayPISpecified() As Boolean
            Get
                Return Me.intersectRoadwayPIFieldSpecified
            End Get
            Set
                Me.intersectRoadwayPIFieldSpecified = Value
            End Set
        End Property

        ''' <summary>
        ''' Written and read under the attribute name contructionType, taken from the property name;
        ''' renaming the property would stop existing files from filling it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property contructionType() As intersectionConstructionType
            Get
                Return Me.contructionTypeField
            End Get
            Set
                Me.contructionTypeField = Value
            End Set
        End Property
        ''' <summary>
        ''' Must be set True alongside contructionType for the attribute to be written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property contructionTypeSpecified() As Boolean
            Get
                Return Me.contructionTypeFieldSpecified
            End Get
            Set
                Me.contructionTypeFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one Corner element: Feature children plus optional start and end values and an
    ''' optional cornerType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Corner
        ''' <summary>
        ''' Named Items but typed Feature(), so unlike the Object lists it needs no type test; each
        ''' entry is written as a Feature element.
        ''' </summary>
        Private itemsField() As Feature
        Private staStartField As Double
        ''' <summary>
        ''' Lets staStart be omitted. A corner can carry staStart, staEnd, both or neither.
        ''' </summary>
        Private staStartFieldSpecified As Boolean
        Private staEndField As Double
        ''' <summary>
        ''' Guards staEnd; nothing here checks it against staStart.
        ''' </summary>
        Private staEndFieldSpecified As Boolean
        Private typeField As cornerType
        ''' <summary>
        ''' False by default, so type is left out until a caller sets it.
        ''' </summary>
        Private typeFieldSpecified As Boolean
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = Value
            End Set
        End Property
        ''' <summary>
        ''' Written only when typeSpecified is True, using the serializer's text for the cornerType
        ''' member.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property type() As cornerType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one Curb element. It has the same layout as Corner, plus an optional sideofRoad
    ''' attribute, and its type uses curbType instead of cornerType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
    System.SerializableAttribute(),
    System.Diagnostics.DebuggerStepThroughAttribute(),
    System.ComponentModel.DesignerCategoryAttribute("code"),
    System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Curb
        ''' <summary>
        ''' Typed Feature list; each entry is written as a Feature child of Curb.
        ''' </summary>
        Private itemsField() As Feature
        Private staStartField As Double
        ''' <summary>
        ''' As in Corner, staStart and staEnd each have their own flag and may appear alone.
        ''' </summary>
        Private staStartFieldSpecified As Boolean
        Private staEndField As Double
        ''' <summary>
        ''' Independent of staStartFieldSpecified; no ordering between the two values is checked.
        ''' </summary>
        Private staEndFieldSpecified As Boolean
        Private sideofRoadField As sideofRoadType
        ''' <summary>
        ''' Starts False, so sideofRoad is omitted until a caller sets this flag.
        ''' </summary>
        Private sideofRoadFieldSpecified As Boolean
        Private typeField As curbType
        ''' <summary>
        ''' Gates curbType output the same way typeFieldSpecified does in Corner.
        ''' </summary>
        Private typeFieldSpecified As Boolean
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Items() As Feature()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staStart() As Double
            Get
                Return Me.staStartField
            End Get
            Set
                Me.staStartField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staStartSpecified() As Boolean
            Get
                Return Me.staStartFieldSpecified
            End Get
            Set
                Me.staStartFieldSpecified = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property staEnd() As Double
            Get
                Return Me.staEndField
            End Get
            Set
                Me.staEndField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property staEndSpecified() As Boolean
            Get
                Return Me.staEndFieldSpecified
            End Get
            Set
                Me.staEndFieldSpecified = Value
            End Set
        End Property
        ''' <summary>
        ''' Enum attribute; reading a file that has it sets sideofRoadSpecified True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property sideofRoad() As sideofRoadType
            Get
                Return Me.sideofRoadField
            End Get
            Set
                Me.sideofRoadField = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property sideofRoadSpecified() As Boolean
            Get
                Return Me.sideofRoadFieldSpecified
            End Get
            Set
                Me.sideofRoadFieldSpecified = Value
            End Set
        End Property
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property type() As curbType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = Value
            End Set
        End Property
        ''' <summary>
        ''' Must be set together with type; otherwise the curb type is not written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = Value
            End Set
        End Property
    End Class

End Namespace
