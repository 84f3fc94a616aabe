' Describes an XML layout for XmlSerializer: a WorkingFolders root with repeated WorkingFolder
' elements, each carrying path and current attributes and its own repeated ShortcutFolder children
' with path, desc, current and uuid.
Imports System.Xml.Serialization
<XmlRootAttribute(ElementName:="WorkingFolders")>
Public Class WorkingFolders

    ''' <summary>
    ''' XmlElement on a list writes each item as a sibling WorkingFolder element directly under the
    ''' root, without a wrapping element.
    ''' </summary>
    <XmlElementAttribute(ElementName:="WorkingFolder")>
    Public Property WorkingFolder As List(Of CivilEssentials.WorkingFolder)
End Class
<XmlRootAttribute(ElementName:="WorkingFolder")>
Public Class WorkingFolder

    <XmlElementAttribute(ElementName:="ShortcutFolder")>
    Public Property ShortcutFolder As List(Of CivilEssentials.ShortcutFolder)

    <XmlAttributeAttribute(AttributeName:="path")>
    Public Property Path As String
    <XmlAttributeAttribute(AttributeName:="current")>
    Public Property Current As String
End Class
<XmlRootAttribute(ElementName:="ShortcutFolder")>
Public Class ShortcutFolder

    <XmlAttributeAttribute(AttributeName:="path")>
    Public Property Path As String

    <XmlAttributeAttribute(AttributeName:="desc")>
    Public Property Desc As String

    <XmlAttributeAttribute(AttributeName:="current")>
    Public Property Current As String
    <XmlAttributeAttribute(AttributeName:="uuid")>
    Public Property Uuid As String
End Class
