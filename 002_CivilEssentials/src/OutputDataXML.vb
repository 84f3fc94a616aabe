' Defines XmlSerializer classes for a WorkingFolders document. The root holds repeated
' WorkingFolder elements with path and current attributes. Each of those holds repeated
' ShortcutFolder elements with path, desc, current and uuid attributes.
Imports System.Xml.Serialization
<XmlRoot(ElementName:="WorkingFolders")>
Public Class WorkingFolders

    ''' <summary>
    ''' Each list item is written as a sibling WorkingFolder element, with no wrapping element.
    ''' </summary>
    <XmlElement(ElementName:="WorkingFolder")>
    Public Property WorkingFolder As List(Of WorkingFolder)

End Class

<XmlRoot(ElementName:="WorkingFolder")>
Public Class WorkingFolder

    <XmlElement(ElementName:="ShortcutFolder")>
    Public Property ShortcutFolder As List(Of ShortcutFolder)

    <XmlAttribute(AttributeName:="path")>
    Public Property Path As String

    <XmlAttribute(AttributeName:="current")>
    Public Property Current As String

End Class

<XmlRoot(ElementName:="ShortcutFolder")>
Public Class ShortcutFolder

    <XmlAttribute(AttributeName:="path")>
    Public Property Path As String

    <XmlAttribute(AttributeName:="desc")>
    Public Property Desc As String

    <XmlAttribute(AttributeName:="current")>
    Public Property Current As String

    <XmlAttribute(AttributeName:="uuid")>
    Public Property Uuid As String

End Class
