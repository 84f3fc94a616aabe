Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Holds Classification information for readin backs from XML file.
''' Used to manage PipeStructure & PipeInvertLabel & InvertLabels reactors
''' </summary>
Public Class ReactorClassification

    ''' <summary>
    ''' The XML element names differ from the property names. Changing an ElementName stops existing
    ''' files from being read back.
    ''' </summary>
    Private _Name As String
    ''' <summary>
    ''' Name of classification. ie 'PipeInvertLabel'
    ''' </summary>
    <XmlElementAttribute(ElementName:="ClassificationName")>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    Private _Description As String
    ''' <summary>
    ''' Description of classification.
    ''' </summary>
    <XmlElementAttribute(ElementName:="ClassificationDescription")>
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As String)
            Me._Description = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, so an entry read back without an IsEnabled element is disabled.
    ''' </summary>
    Private _IsEnabled As Boolean
    ''' <summary>
    ''' Used for skipping during readin and while 
    ''' </summary>
    <XmlElementAttribute(ElementName:="IsEnabled")>
    Public Property IsEnabled() As Boolean
        Get
            Return Me._IsEnabled
        End Get
        Set(ByVal value As Boolean)
            Me._IsEnabled = value
        End Set
    End Property
End Class
