' Declares empty placeholder types for LandXML 1.2 elements, each marked Serializable and mapped
' by XmlType to the LandXML-1.2 schema namespace, so that other classes can refer to them by type.
' None has members, so none carries data of its own. Option Strict Off allows late binding and
' implicit narrowing conversions in this file.
Option Strict Off
Option Explicit On

Namespace LandXMLClass

    ' LandXML element types the other classes of this folder refer to and no file declared.
    ' They carry only what those classes use.
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class Feature
    End Class

    ''' <summary>
    ''' With no public fields or properties, the XmlSerializer writes an instance as an empty
    ''' element and, on reading, skips the child elements and attributes it cannot map instead of
    ''' failing.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class PointType
    End Class

    ''' <summary>
    ''' The namespace string must match the one on the other LandXML types exactly, since
    ''' XmlSerializer matches elements by name and namespace together.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class FieldNote
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class ConnSpiral
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class Curve1
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class Spiral
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class PointType3dReq
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class RawObservationType
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class Annotation
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class DocFileRef
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class HeadOfPower
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class OffsetVals
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class Personnel
    End Class

    ''' <summary>
    ''' Serializable matters only to the runtime's binary formatters; XmlSerializer works without
    ''' it.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.landxml.org/schema/LandXML-1.2")>
    Public Class PurposeOfSurvey
    End Class

End Namespace
