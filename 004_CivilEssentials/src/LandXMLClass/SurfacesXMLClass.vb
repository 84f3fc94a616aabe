' Maps the surface part of the LandXML 1.2 schema onto plain .NET classes that XmlSerializer fills
' when reading and walks when writing. Data nests top-down: Surfaces holds Surface entries, and
' each Surface holds a mixed Items list of Definition, SourceData and Watersheds objects.
' Definition carries points and faces, while SourceData carries the boundary, breakline, contour,
' data-point and point-file groups. Every member only stores what the serializer or a caller hands
' it; nothing is checked, parsed or computed, apart from an enum cast in Breakline. Optional
' attributes use the serializer's paired xxxSpecified convention, so a caller must set both a
' value and its flag for that attribute to appear in the output.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization

Namespace LandXMLClass


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Surfaces

        ''' <summary>
        ''' Each entry is written as its own Surface element directly inside Surfaces, with no
        ''' wrapper element. The getter hands out this same array rather than a copy, so changing an
        ''' entry through it changes this object.
        ''' </summary>
        Private surfaceField() As Surface

        ''' <summary>
        ''' Repeated SurfVolumes children are written after all Surface elements, because the
        ''' serializer writes members in declaration order. Reordering these fields therefore
        ''' changes the element order in the output.
        ''' </summary>
        Private surfVolumesField() As SurfVolumes

        ''' <summary>
        ''' Feature children come last among the elements of Surfaces. Almost every class in this
        ''' file has its own Feature array like this one, and each instance keeps a separate list.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Written as the desc attribute of the Surfaces element. When it is Nothing the attribute
        ''' is left out entirely rather than written as an empty string.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Written as the name attribute. It is plain text with no uniqueness or format check here,
        ''' so duplicate names across documents or entries are accepted.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Holds the value for the state attribute, but that attribute is written only while
        ''' stateFieldSpecified is True. Until a caller sets a value, the field holds the enum's
        ''' zero value, which never reaches the output on its own.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified, which the serializer finds by its naming convention. False on
        ''' write drops the state attribute. After a read it is True only if the attribute was
        ''' present, so a caller can tell an absent state from one that equals the default.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Surface")>
        Public Property Surface() As Surface()
            Get
                ' Returns the stored array itself, which is Nothing when no Surface has been
                ' assigned. Callers that loop over it should test for Nothing first.
                Return Me.surfaceField
            End Get
            Set(ByVal value As Surface())
                Me.surfaceField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("SurfVolumes")>
        Public Property SurfVolumes() As SurfVolumes()
            Get
                Return Me.surfVolumesField
            End Get
            Set(ByVal value As SurfVolumes())
                Me.surfVolumesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Surface

        ''' <summary>
        ''' Mixed list in which the element name for each entry is picked from its runtime type:
        ''' Definition, SourceData or Watersheds. An entry of any other type makes serialization
        ''' throw. Entries are written in array order, so a Surface with SourceData before
        ''' Definition keeps that sequence on output.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Feature elements are written after every entry of Items, whatever order the Items
        ''' entries are in.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Surface name, written as an attribute and left out when Nothing. Nothing here links it
        ''' to any other name in the document.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Free-text description attribute. Like name, it is omitted from the output when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Written as the OID attribute and carried as opaque text. No format or uniqueness is
        ''' checked in this class.
        ''' </summary>
        Private oIDField As String

        ''' <summary>
        ''' The state attribute for this surface. It is written only when stateFieldSpecified is
        ''' True, so assigning a state without the flag has no effect on the XML.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified. The serializer sets it to True on read when the state attribute
        ''' was present and leaves it False otherwise.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Definition", GetType(Definition)),
     System.Xml.Serialization.XmlElementAttribute("SourceData", GetType(SourceData)),
     System.Xml.Serialization.XmlElementAttribute("Watersheds", GetType(Watersheds))>
        Public Property Items() As Object()
            Get
                ' One array carries all three kinds of child, so callers must test each entry's
                ' type before casting, for example TypeOf item Is Definition, before reaching its
                ' members.
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property OID() As String
            Get
                Return Me.oIDField
            End Get
            Set(ByVal value As String)
                Me.oIDField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Definition

        ''' <summary>
        ''' Points go inside a single Pnts wrapper element, each written as a P child; this is the
        ''' one array in the file that uses a wrapper rather than bare repeated elements. With
        ''' IsNullable:=False, a Nothing entry is not written as an xsi:nil element.
        ''' </summary>
        Private pntsField() As P

        ''' <summary>
        ''' One or more Faces elements follow the Pnts wrapper, each grouping its own F entries.
        ''' This class holds both lists side by side and never checks them against each other.
        ''' </summary>
        Private facesField() As Faces

        ''' <summary>
        ''' Feature elements for the definition, written after the Faces elements.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' surfType has no Specified partner, so it is always written, even on a Definition that
        ''' never had it set. In that case it carries the enum's zero value.
        ''' </summary>
        Private surfTypeField As surfTypeEnum

        ''' <summary>
        ''' The area2DSurf attribute, written only when area2DSurfFieldSpecified is True. For
        ''' example, area2DSurf = 1250.5 with the flag left False produces no attribute at all.
        ''' </summary>
        Private area2DSurfField As Double

        ''' <summary>
        ''' Presence flag for area2DSurf, found by the serializer through the area2DSurfSpecified
        ''' name. The serializer sets it on read when the attribute exists.
        ''' </summary>
        Private area2DSurfFieldSpecified As Boolean

        ''' <summary>
        ''' The area3DSurf attribute, paired with its own flag below. It is stored independently of
        ''' area2DSurf, and no relation between the two values is enforced.
        ''' </summary>
        Private area3DSurfField As Double

        ''' <summary>
        ''' Must be True for area3DSurf to be written. A read leaves it False when the attribute is
        ''' missing, and area3DSurf then stays 0.
        ''' </summary>
        Private area3DSurfFieldSpecified As Boolean

        ''' <summary>
        ''' Highest elevation attribute. It is not checked against elevMin, so a caller can store a
        ''' maximum below the minimum and it will be written as is.
        ''' </summary>
        Private elevMaxField As Double

        ''' <summary>
        ''' Presence flag for elevMax. It follows the same rule as the other Specified flags in this
        ''' file: False means the attribute is left out.
        ''' </summary>
        Private elevMaxFieldSpecified As Boolean

        ''' <summary>
        ''' Lowest elevation attribute, optional through its flag below. As with elevMax, nothing
        ''' ties it to the point elevations in Pnts.
        ''' </summary>
        Private elevMinField As Double

        ''' <summary>
        ''' Presence flag for elevMin. It is set on read only when the attribute appears.
        ''' </summary>
        Private elevMinFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("P", IsNullable:=False)>
        Public Property Pnts() As P()
            Get
                Return Me.pntsField
            End Get
            Set(ByVal value As P())
                Me.pntsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Faces")>
        Public Property Faces() As Faces()
            Get
                Return Me.facesField
            End Get
            Set(ByVal value As Faces())
                Me.facesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property surfType() As surfTypeEnum
            Get
                Return Me.surfTypeField
            End Get
            Set(ByVal value As surfTypeEnum)
                Me.surfTypeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property area2DSurf() As Double
            Get
                Return Me.area2DSurfField
            End Get
            Set(ByVal value As Double)
                Me.area2DSurfField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property area2DSurfSpecified() As Boolean
            Get
                Return Me.area2DSurfFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.area2DSurfFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property area3DSurf() As Double
            Get
                Return Me.area3DSurfField
            End Get
            Set(ByVal value As Double)
                Me.area3DSurfField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property area3DSurfSpecified() As Boolean
            Get
                Return Me.area3DSurfFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.area3DSurfFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property elevMax() As Double
            Get
                Return Me.elevMaxField
            End Get
            Set(ByVal value As Double)
                Me.elevMaxField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property elevMaxSpecified() As Boolean
            Get
                Return Me.elevMaxFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.elevMaxFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property elevMin() As Double
            Get
                Return Me.elevMinField
            End Get
            Set(ByVal value As Double)
                Me.elevMinField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property elevMinSpecified() As Boolean
            Get
                Return Me.elevMinFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.elevMinFieldSpecified = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class P
        Inherits PointType

        ''' <summary>
        ''' The positiveInteger attribute is held as a String, so a value such as "17" stays text.
        ''' No numeric conversion or range check happens here, and the coordinates and other members
        ''' inherited from PointType are written together with this id.
        ''' </summary>
        Private idField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="positiveInteger")>
        Public Property id() As String
            Get
                ' Returns the id text exactly as read or assigned. Any comparison with other ids
                ' is text-based unless the caller converts it.
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Faces

        ''' <summary>
        ''' Each F entry is written as a repeated F element directly inside Faces, in array order.
        ''' </summary>
        Private fField() As F

        ''' <summary>
        ''' Feature elements for this face group, written after all F elements.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Description attribute of the face group, omitted when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Name attribute of the face group, omitted when Nothing. It is not checked for
        ''' uniqueness.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' State attribute of the face group. It is written only when stateFieldSpecified is True.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Presence flag behind stateSpecified for the face group. It is set on read when the
        ''' attribute exists.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("F")>
        Public Property F() As F()
            Get
                Return Me.fField
            End Get
            Set(ByVal value As F())
                Me.fField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class F

        ''' <summary>
        ''' The i attribute is typed integer in the schema but kept as a String. It is therefore
        ''' never parsed or range-checked in this class.
        ''' </summary>
        Private iField As String

        ''' <summary>
        ''' Because this is an array on an attribute, the serializer writes all entries into a
        ''' single n attribute separated by spaces. For example, {"3","7","12"} becomes n="3 7 12",
        ''' and on read that list is split back into three entries.
        ''' </summary>
        Private nField() As String

        ''' <summary>
        ''' The b attribute, positiveInteger in the schema, stored as text just like P.id.
        ''' </summary>
        Private bField As String

        ''' <summary>
        ''' Receives the element's text content. Each text node becomes one entry, so &lt;F&gt;1 2
        ''' 3&lt;/F&gt; gives Text = {"1 2 3"}, a single string that is not split into numbers. The
        ''' entries are written back one after another.
        ''' </summary>
        Private textField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
        Public Property i() As String
            Get
                Return Me.iField
            End Get
            Set(ByVal value As String)
                Me.iField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
        Public Property n() As String()
            Get
                ' Returns the stored array, which is Nothing when no n attribute was read or set.
                ' In that case the attribute is not written.
                Return Me.nField
            End Get
            Set(ByVal value As String())
                Me.nField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="positiveInteger")>
        Public Property b() As String
            Get
                Return Me.bField
            End Get
            Set(ByVal value As String)
                Me.bField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class SourceData

        ''' <summary>
        ''' The element name is chosen per entry from its runtime type among six types; for example,
        ''' a Breaklines object is written as a Breaklines element. Entries keep their array order,
        ''' so a list that mixes contours and breaklines is written back in the same sequence.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Feature elements for the source data, written after all Items entries.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Boundaries", GetType(Boundaries)),
     System.Xml.Serialization.XmlElementAttribute("Breaklines", GetType(Breaklines)),
     System.Xml.Serialization.XmlElementAttribute("Chain", GetType(Chain)),
     System.Xml.Serialization.XmlElementAttribute("Contours", GetType(Contours)),
     System.Xml.Serialization.XmlElementAttribute("DataPoints", GetType(DataPoints)),
     System.Xml.Serialization.XmlElementAttribute("PointFiles", GetType(PointFiles))>
        Public Property Items() As Object()
            Get
                ' Callers receive one array of mixed types and must check each entry's type before
                ' casting.
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Boundaries

        ''' <summary>
        ''' Each Boundary is written as a repeated element directly inside Boundaries, in array
        ''' order.
        ''' </summary>
        Private boundaryField() As Boundary

        ''' <summary>
        ''' Feature elements for the boundary group, written after the Boundary elements.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Boundary")>
        Public Property Boundary() As Boundary()
            Get
                Return Me.boundaryField
            End Get
            Set(ByVal value As Boundary())
                Me.boundaryField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Boundary

        ''' <summary>
        ''' Both choices are Strings, so the runtime type cannot pick the element name. Through
        ''' XmlChoiceIdentifier, the serializer reads ItemElementName to decide between PntList2D
        ''' and PntList3D, and sets it on read. The string itself holds the raw coordinate list,
        ''' unparsed.
        ''' </summary>
        Private itemField As Object

        ''' <summary>
        ''' Must be set together with Item before writing. If left untouched, it holds the enum's
        ''' zero value and names whatever element that value stands for.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType

        ''' <summary>
        ''' Feature elements for the boundary, written after the PntList element.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' bndType has no Specified partner, so it is always written; a new Boundary writes the
        ''' enum's zero value.
        ''' </summary>
        Private bndTypeField As surfBndType

        ''' <summary>
        ''' A Boolean attribute with no presence flag, so it always appears in the output. An
        ''' untouched Boundary writes edgeTrim="false".
        ''' </summary>
        Private edgeTrimField As Boolean

        ''' <summary>
        ''' Area attribute, written only when areaFieldSpecified is True. Nothing here computes it
        ''' from the point list in Item.
        ''' </summary>
        Private areaField As Double

        ''' <summary>
        ''' Presence flag for area. It is set on read when the attribute exists, so a value of 0
        ''' with the flag False means the attribute was absent.
        ''' </summary>
        Private areaFieldSpecified As Boolean

        ''' <summary>
        ''' Description attribute of the boundary, omitted when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Name attribute of the boundary, omitted when Nothing.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' State attribute of the boundary, written only with its flag set.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified for the boundary.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D", GetType(String)),
     System.Xml.Serialization.XmlElementAttribute("PntList3D", GetType(String)),
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item() As Object
            Get
                ' Returns the raw point-list text. ItemElementName tells whether it came from a
                ' PntList2D or a PntList3D element.
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName() As ItemChoiceType
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType)
                Me.itemElementNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property bndType() As surfBndType
            Get
                Return Me.bndTypeField
            End Get
            Set(ByVal value As surfBndType)
                Me.bndTypeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property edgeTrim() As Boolean
            Get
                Return Me.edgeTrimField
            End Get
            Set(ByVal value As Boolean)
                Me.edgeTrimField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property area() As Double
            Get
                Return Me.areaField
            End Get
            Set(ByVal value As Double)
                Me.areaField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property areaSpecified() As Boolean
            Get
                Return Me.areaFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.areaFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Breaklines

        ''' <summary>
        ''' All Breakline elements are written before any RetWall element. If a read document
        ''' interleaves the two, that interleaving is not reproduced on write.
        ''' </summary>
        Private breaklineField() As Breakline

        ''' <summary>
        ''' Retaining-wall entries, written as repeated RetWall elements after the breaklines.
        ''' </summary>
        Private retWallField() As RetWall

        ''' <summary>
        ''' Feature elements for the breakline group, written last.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Breakline")>
        Public Property Breakline() As Breakline()
            Get
                Return Me.breaklineField
            End Get
            Set(ByVal value As Breakline())
                Me.breaklineField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("RetWall")>
        Public Property RetWall() As RetWall()
            Get
                Return Me.retWallField
            End Get
            Set(ByVal value As RetWall())
                Me.retWallField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Breakline

        ''' <summary>
        ''' As in Boundary, both choices are Strings. The element name PntList2D or PntList3D
        ''' therefore comes from ItemElementName and not from the object's type.
        ''' </summary>
        Private itemField As Object

        ''' <summary>
        ''' Stored as ItemChoiceType, although the public property below reads and writes
        ''' ItemChoiceType2. The two are bridged only by casts.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType

        ''' <summary>
        ''' Feature elements for the breakline, written after the PntList element.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' brkType attribute, written only when brkTypeFieldSpecified is True.
        ''' </summary>
        Private brkTypeField As breakLineType

        ''' <summary>
        ''' Presence flag for brkType. It is set on read when the attribute exists.
        ''' </summary>
        Private brkTypeFieldSpecified As Boolean

        ''' <summary>
        ''' Description attribute of the breakline, omitted when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Name attribute of the breakline, omitted when Nothing.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' State attribute of the breakline, written only with its flag set.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified for the breakline.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PntList2D", GetType(String)),
     System.Xml.Serialization.XmlElementAttribute("PntList3D", GetType(String)),
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                Me.itemField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName() As ItemChoiceType2
            Get
                ' CType between two enum types keeps the underlying number. A stored value of 1,
                ' for example, comes back as whichever ItemChoiceType2 member has the value 1. The
                ' serializer works only with ItemChoiceType2, because that is the property's
                ' declared type.
                Return CType(Me.itemElementNameField, ItemChoiceType2)
            End Get
            Set(ByVal value As ItemChoiceType2)
                ' Converts back by number too, so a value set through this property reads back as
                ' the same ItemChoiceType2 member, even though the field's own type differs.
                Me.itemElementNameField = CType(value, ItemChoiceType)
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property brkType() As breakLineType
            Get
                Return Me.brkTypeField
            End Get
            Set(ByVal value As breakLineType)
                Me.brkTypeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property brkTypeSpecified() As Boolean
            Get
                Return Me.brkTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.brkTypeFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class RetWall

        ''' <summary>
        ''' Wall points, each written as a RetWallPnt element in array order. The order is kept
        ''' exactly as stored.
        ''' </summary>
        Private retWallPntField() As RetWallPnt

        ''' <summary>
        ''' Feature elements for the wall, written after its points.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Description attribute of the wall, omitted when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Name attribute of the wall, omitted when Nothing.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' State attribute of the wall, written only with its flag set.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified for the wall.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("RetWallPnt")>
        Public Property RetWallPnt() As RetWallPnt()
            Get
                Return Me.retWallPntField
            End Get
            Set(ByVal value As RetWallPnt())
                Me.retWallPntField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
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

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class RetWallPnt
        Inherits PointType3dReq

        ''' <summary>
        ''' Height has no Specified partner, so it is always written; a point without an assigned
        ''' height writes height="0". The coordinates come from PointType3dReq and are serialized
        ''' together with it.
        ''' </summary>
        Private heightField As Double

        ''' <summary>
        ''' Offset is also always written, defaulting to 0. It is stored independently of height,
        ''' with no relation checked.
        ''' </summary>
        Private offsetField As Double

        ''' <summary>
        ''' Collects the element's text nodes. For example, &lt;RetWallPnt ...&gt;10 20
        ''' 5&lt;/RetWallPnt&gt; yields {"10 20 5"}, which is written back unchanged and never
        ''' parsed.
        ''' </summary>
        Private text1Field() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property height() As Double
            Get
                Return Me.heightField
            End Get
            Set(ByVal value As Double)
                Me.heightField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property offset() As Double
            Get
                Return Me.offsetField
            End Get
            Set(ByVal value As Double)
                Me.offsetField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text1() As String()
            Get
                Return Me.text1Field
            End Get
            Set(ByVal value As String())
                Me.text1Field = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Contours

        ''' <summary>
        ''' Contour entries, written as repeated Contour elements in array order.
        ''' </summary>
        Private contourField() As Contour

        ''' <summary>
        ''' Feature elements for the contour group, written after every Contour.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Contour")>
        Public Property Contour() As Contour()
            Get
                Return Me.contourField
            End Get
            Set(ByVal value As Contour())
                Me.contourField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Contour

        ''' <summary>
        ''' With no XML attribute on its property, the serializer writes this by default as a child
        ''' element named PntList2D, before any Feature element. It is one unparsed string holding
        ''' the whole coordinate list.
        ''' </summary>
        Private pntList2DField As String

        Private featureField() As Feature

        ''' <summary>
        ''' elev has no presence flag, so it is always written. A contour that was never given an
        ''' elevation is written with elev="0".
        ''' </summary>
        Private elevField As Double

        '''<remarks/>
        Public Property PntList2D() As String
            Get
                Return Me.pntList2DField
            End Get
            Set(ByVal value As String)
                Me.pntList2DField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property elev() As Double
            Get
                Return Me.elevField
            End Get
            Set(ByVal value As Double)
                Me.elevField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class DataPoints

        ''' <summary>
        ''' Each entry is written as a separate PntList3D element, and each keeps its raw coordinate
        ''' text. An empty array or Nothing writes none.
        ''' </summary>
        Private pntList3DField() As String

        ''' <summary>
        ''' Feature elements for the data points, written after the PntList3D elements.
        ''' </summary>
        Private featureField() As Feature

        ''' <summary>
        ''' Text nodes of the DataPoints element itself, kept as strings in the order read.
        ''' </summary>
        Private textField() As String

        ''' <summary>
        ''' Name attribute of the data-point set, omitted when Nothing.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Description attribute, omitted when Nothing.
        ''' </summary>
        Private descField As String

        ''' <summary>
        ''' Code attribute, stored as free text with no lookup.
        ''' </summary>
        Private codeField As String

        ''' <summary>
        ''' State attribute, written only when stateFieldSpecified is True.
        ''' </summary>
        Private stateField As stateType

        ''' <summary>
        ''' Backs stateSpecified for the data-point set.
        ''' </summary>
        Private stateFieldSpecified As Boolean

        ''' <summary>
        ''' pntRef is stored as plain text. Nothing in this class resolves it to a point.
        ''' </summary>
        Private pntRefField As String

        ''' <summary>
        ''' pointGeometry attribute, written only when pointGeometryFieldSpecified is True.
        ''' </summary>
        Private pointGeometryField As pointGeometryType

        ''' <summary>
        ''' Presence flag for pointGeometry. It is set on read when the attribute exists.
        ''' </summary>
        Private pointGeometryFieldSpecified As Boolean

        ''' <summary>
        ''' DTMAttribute value. Its property name keeps the capitalisation of the XML attribute,
        ''' which the serializer uses as the attribute name.
        ''' </summary>
        Private dTMAttributeField As DTMAttributeType

        ''' <summary>
        ''' Presence flag for DTMAttribute. False leaves the attribute out even when a value was
        ''' assigned.
        ''' </summary>
        Private dTMAttributeFieldSpecified As Boolean

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PntList3D")>
        Public Property PntList3D() As String()
            Get
                Return Me.pntList3DField
            End Get
            Set(ByVal value As String())
                Me.pntList3DField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property desc() As String
            Get
                Return Me.descField
            End Get
            Set(ByVal value As String)
                Me.descField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property code() As String
            Get
                Return Me.codeField
            End Get
            Set(ByVal value As String)
                Me.codeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property state() As stateType
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As stateType)
                Me.stateField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property stateSpecified() As Boolean
            Get
                Return Me.stateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.stateFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property pntRef() As String
            Get
                Return Me.pntRefField
            End Get
            Set(ByVal value As String)
                Me.pntRefField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property pointGeometry() As pointGeometryType
            Get
                Return Me.pointGeometryField
            End Get
            Set(ByVal value As pointGeometryType)
                Me.pointGeometryField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property pointGeometrySpecified() As Boolean
            Get
                Return Me.pointGeometryFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pointGeometryFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property DTMAttribute() As DTMAttributeType
            Get
                Return Me.dTMAttributeField
            End Get
            Set(ByVal value As DTMAttributeType)
                Me.dTMAttributeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DTMAttributeSpecified() As Boolean
            Get
                Return Me.dTMAttributeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dTMAttributeFieldSpecified = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class PointFiles

        ''' <summary>
        ''' Each PointFile is written as a repeated element directly inside PointFiles, in array
        ''' order.
        ''' </summary>
        Private pointFileField() As PointFile

        ''' <summary>
        ''' Feature elements for the point-file group, written after the PointFile elements.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PointFile")>
        Public Property PointFile() As PointFile()
            Get
                Return Me.pointFileField
            End Get
            Set(ByVal value As PointFile())
                Me.pointFileField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class PointFile

        ''' <summary>
        ''' The file name is stored exactly as given. This class never opens, resolves or checks the
        ''' file.
        ''' </summary>
        Private fileNameField As String

        ''' <summary>
        ''' A free-form String rather than an enum, so any value round-trips unchanged.
        ''' </summary>
        Private fileTypeField As String

        ''' <summary>
        ''' Also a free-form String with no check against fileType.
        ''' </summary>
        Private fileFormatField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set(ByVal value As String)
                Me.fileNameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property fileType() As String
            Get
                Return Me.fileTypeField
            End Get
            Set(ByVal value As String)
                Me.fileTypeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property fileFormat() As String
            Get
                Return Me.fileFormatField
            End Get
            Set(ByVal value As String)
                Me.fileFormatField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2558.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.landxml.org/schema/LandXML-1.2"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2", IsNullable:=False)>
    Public Class Watersheds

        ''' <summary>
        ''' Each entry is written as a repeated Watershed element inside Watersheds, in array order.
        ''' </summary>
        Private watershedField() As Watershed

        ''' <summary>
        ''' Feature elements for the watershed group, written after the Watershed elements.
        ''' </summary>
        Private featureField() As Feature

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Watershed")>
        Public Property Watershed() As Watershed()
            Get
                Return Me.watershedField
            End Get
            Set(ByVal value As Watershed())
                Me.watershedField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Feature")>
        Public Property Feature() As Feature()
            Get
                Return Me.featureField
            End Get
            Set(ByVal value As Feature())
                Me.featureField = value
            End Set
        End Property
    End Class

End Namespace
